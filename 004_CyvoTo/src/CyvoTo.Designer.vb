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
    End Enum

    Public Enum 策略 As Integer
        少数 = 0
        多数 = 1
        右转 = 2
        黑色 = 3
        白色 = 4
    End Enum


End Namespace
