' Enumerations for paper sizes, orientation, program commands, data commands, and wheel and
' left-button states; 计数器.滚轮 reports 滚轮状态 values.
Namespace CyvoTo

Module 枚举
    '纸张类型
    Public Enum 纸张
        ''' <summary>
        ''' Each size series has its own block of tens: A at 10, B at 20, K at 30.
        ''' </summary>
        A3 = 10
        A4 = 11
        A5 = 12
        B4 = 20
        B5 = 21
        K8 = 30
        K16 = 31
    End Enum
    '两个方向
    Public Enum 方向
        横向
        纵向
    End Enum


End Module


    '主程序动作指令
Public Enum 指令集
    无
    新建
    删除
    保存
    修改
    替换
    放弃
    返回
    确定
    图片
    素材
End Enum

    Public Enum 数据指令
        读取散点
    End Enum


    ' 滚轮状态
    Public Enum 滚轮状态
        开始滚轮
        滚动
        结束滚轮
        静止
    End Enum

    ' 左键状态
    Public Enum 左键状态
        空闲
        点击
        抬起
        按下
        离开
    End Enum

End Namespace
