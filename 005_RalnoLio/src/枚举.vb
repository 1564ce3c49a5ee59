''' <summary>
''' The kinds of option list 变换.字符串转列表 turns into codes (待定: none chosen yet).
''' </summary>
Public Enum 枚举
    待定
    线型
    所属页
    排列方式
    内容模式
    内容类型
    文字类型
    文字形式
    页码形式
    底格类型
    例字状态
    文字样式
    笔势样式
    背景
End Enum
