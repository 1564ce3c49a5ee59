Namespace CyvoTo
''' <summary>
''' 表示文本输入模式的枚举。
''' </summary>
Public Enum MyTextBoxMode As UInteger
    ''' <summary>
    ''' 不限制输入
    ''' </summary>
    Normal

    ''' <summary>
    ''' 只允许输入数字。
    ''' </summary>
    OnlyDigits

    ''' <summary>
    ''' 允许输入数字和小数点。
    ''' </summary>
    DigitsWithDecimal
End Enum

End Namespace
