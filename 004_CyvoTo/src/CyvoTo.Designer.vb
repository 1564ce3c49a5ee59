Namespace CyvoTo

    Friend Enum SqlTyp As Integer
        sql = 0
        acc = 1
        lite = 2
    End Enum

    Public Enum 曲线类型 As Integer
        线段 = 0
        贝塞尔 = 1
    End Enum

    Public Enum 软件版本 As Integer
        基础版 = 0
        家庭版 = 1
        机构版 = 2
        专业版 = 3
        试用版 = 4
        内测版 = 5
        标准版 = 6
        非机构版 = 7
        免费版 = 8
        演示 = 9
        小贴士 = 10
        ToB = 11
        个人版 = 12
        人形 = 13
        作业 = 14
        内容 = 15
        分发 = 16
        扫盲班 = 17
        是 = 18
        汉字频道 = 19
        笔顺 = 20
        通用 = 21
    End Enum

    Public Enum 策略 As Integer
        少数 = 0
        多数 = 1
        右转 = 2
        黑色 = 3
        白色 = 4
    End Enum


End Namespace
