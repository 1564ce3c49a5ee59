''' <summary>
''' Turns Chinese display labels into numeric codes, and converts between writing-direction labels
''' and 模板.流式排列 values. 字符串转列表 splits a delimited label string and pairs each piece with a code that
''' depends on the 枚举 category asked for. 底格编号 maps grid names, including some internal style names,
''' to codes returned as strings. The two 书写替换 overloads convert in opposite directions, but the
''' round trip can change the value because several layouts collapse onto one label. All members are
''' Shared and keep no state, so they can be called in any order.
''' </summary>
Public Class 变换
    Public Shared Function 字符串转列表(ByVal 字符 As String, ByVal 类型 As 枚举, Optional ByVal 分隔符 As String = ",") As List(Of CyvoTo.KeyVal)
        Dim L As New List(Of CyvoTo.KeyVal)
        Dim a As Array = Split(字符, 分隔符)
        ' UBound covers every piece that Split produced, so empty pieces from doubled or trailing
        ' delimiters become items too. An empty input string still gives one item whose Val is
        ' empty.
        For i = 0 To UBound(a)
            Dim K1 As New CyvoTo.KeyVal
            ' Val always keeps the original label text, even when no code matches it below.
            K1.Val = a(i)
            Select Case 类型
                Case 枚举.线型
                    ' A label with no matching Case leaves key untouched, so it keeps whatever
                    ' KeyVal starts with. This holds for every category except 文字样式 and 笔势样式,
                    ' which have a Case Else.
                    Select Case K1.Val
                        Case "矩形"
                            K1.key = 0
                        Case "线条"
                            K1.key = 2
                    End Select
                Case 枚举.所属页
                    Select Case K1.Val
                        Case "当前页"
                            K1.key = 0
                        Case "其他页"
                            K1.key = 5
                        Case "所有页"
                            K1.key = 1
                        Case "奇数页"
                            K1.key = 2
                        Case "偶数页"
                            K1.key = 3
                        Case "自定页"
                            K1.key = 4
                    End Select
                Case 枚举.排列方式
                    Select Case K1.Val
                        Case "左右上下"
                            K1.key = 0
                        Case "左起纵向"
                            K1.key = 1
                        Case "右起纵向"
                            K1.key = 3
                    End Select
                Case 枚举.内容模式
                    Select Case K1.Val
                        ' Several synonyms share one code here, so "统一" and "统一模式" both give 0,
                        ' and "单独", "独自" and "独自模式" all give 1.
                        Case "统一", "统一模式"
                            K1.key = 0
                        Case "单独", "独自", "独自模式"
                            K1.key = 1
                        Case "分页"
                            K1.key = 2
                    End Select
                Case 枚举.内容类型
                    Select Case K1.Val
                        Case "整篇文字"
                            K1.key = 2
                        Case "整篇重复"
                            K1.key = 4
                        Case "首字重复"
                            K1.key = 1
                        Case "例字跟写"
                            K1.key = 5
                    End Select
                Case 枚举.文字类型
                    Select Case K1.Val
                        ' The same text can map differently by category: "拼音" gives 11 here but 3
                        ' under 文字形式, and "部首" gives 6 here but 4 there.
                        Case "汉字"
                            K1.key = 0
                        Case "部首"
                            K1.key = 6
                        Case "拼音"
                            K1.key = 11
                        Case "字母"
                            K1.key = 13
                        Case "笔画"
                            K1.key = 7
                        Case "控笔"
                            K1.key = 5
                        Case "图片"
                            K1.key = 1
                    End Select
                Case 枚举.文字形式
                    Select Case K1.Val
                        Case "文本"
                            K1.key = 8
                        Case "页码"
                            K1.key = 2
                        Case "拼音"
                            K1.key = 3
                        Case "部首"
                            K1.key = 4
                        Case "笔数"
                            K1.key = 6
                        Case "结构"
                            K1.key = 5
                    End Select
                Case 枚举.页码形式
                    Select Case K1.Val
                        Case "X"
                            K1.key = 0
                        Case "X/Y"
                            K1.key = 1
                        Case "第X页"
                            K1.key = 2
                        Case "第X/Y页"
                            K1.key = 3
                        Case "自定义"
                            K1.key = 4

                    End Select
                Case 枚举.底格类型
                    Select Case K1.Val
                        ' These codes partly differ from 底格编号 for the same meaning. "线条" is 9 in
                        ' both, but 底格编号 has no "线格" or "圆格" and maps unknown names to 10.
                        Case "米字格"
                            K1.key = 0
                        Case "田字格"
                            K1.key = 1
                        Case "回字格"
                            K1.key = 2
                        Case "拼音格"
                            K1.key = 3
                        Case "四线"
                            K1.key = 4
                        Case "方格"
                            K1.key = 5
                        Case "圆格"
                            K1.key = 6
                        Case "线格"
                            K1.key = 8
                        Case "线条"
                            K1.key = 9
                        Case "横格"
                            K1.key = 7
                    End Select
                Case 枚举.例字状态
                    Select Case K1.Val
                        Case "有例字"
                            K1.key = 0
                        Case "无例字"
                            K1.key = 1
                    End Select
                Case 枚举.文字样式
                    Select Case K1.Val
                        ' The Case Else below also gives 8, so any unrecognised style falls back
                        ' to the same code as "描红".
                        Case "描红", "描红字", "实心字"
                            K1.key = 8
                        Case "空心", "空心字"
                            K1.key = 0
                        Case "例字"
                            K1.key = 7
                        Case "散点"
                            K1.key = 2
                        Case "空白"
                            K1.key = 3
                        Case "解析"
                            K1.key = 5
                        Case "笔势", "笔势字"
                            K1.key = 10
                        Case Else
                            K1.key = 8
                    End Select
                Case 枚举.笔势样式
                    Select Case K1.Val
                        ' Only the hollow labels give 1; every other text, including an empty
                        ' piece, gives 0.
                        Case "描红", "描红字", "实心字"
                            K1.key = 0
                        Case "空心", "空心字"
                            K1.key = 1
                        Case Else
                            K1.key = 0
                    End Select
                Case 枚举.背景
                    Select Case K1.Val
                        Case "无"
                            K1.key = 0
                        Case "全部"
                            K1.key = 1
                        Case "交替"
                            K1.key = 2
                        Case "反交"
                            K1.key = 3
                        Case "首列"
                            K1.key = 4
                        Case "奇列"
                            K1.key = 5
                        Case "偶列"
                            K1.key = 6
                        Case "首行"
                            K1.key = 7
                        Case "奇行"
                            K1.key = 8
                        Case "偶行"
                            K1.key = 9
                    End Select
            End Select
            ' Each piece is added whether or not a code was assigned, so the list length always
            ' equals the number of split pieces. For example, "矩形,线条" under 线型 gives keys 0 and 2.
            L.Add(K1)
        Next
        Return L
    End Function
    ''' <summary>
    ''' Integer codes are assigned to the String return value, so a caller gets text such as "9" for
    ''' both "横线" and "纵线". Any name not listed, including Nothing, gives "10".
    ''' </summary>
    Public Shared Function 底格编号(ByVal s As String) As String
        Select Case s
            Case "DL_田米21020_Ge", "米字格"
                底格编号 = 0
            Case "DL_田字21020_Ge"
                底格编号 = 1
            Case "回字格"
                底格编号 = 2
            Case "拼音格"
                底格编号 = 3
            Case "两线三格"
                底格编号 = 4
            Case "方圆格"
                底格编号 = 6
            Case "方格"
                底格编号 = 5
            Case "横格"
                底格编号 = 7
            Case "横线"
                底格编号 = 9
            Case "纵线"
                底格编号 = 9
            Case Else
                底格编号 = 10
        End Select
        Return 底格编号
    End Function
    ''' <summary>
    ''' Only the two exact labels are recognised. Any other text, including Nothing or a label with
    ''' extra spaces, falls to 上下左右.
    ''' </summary>
    Public Shared Function 书写替换(ByVal S As String) As 模板.流式排列
        Dim R As 模板.流式排列
        Select Case S
            Case "横向书写"
                R = 模板.流式排列.左右上下
            Case "纵向书写"
                R = 模板.流式排列.上下右左
            Case Else
                R = 模板.流式排列.上下左右
        End Select
        Return R
    End Function
    ''' <summary>
    ''' Only 左右上下 and 右左上下 count as horizontal. Every other member, 上下左右 included, becomes "纵向书写",
    ''' and the first overload maps that label back to 上下右左. So 上下左右 converted to text and back ends
    ''' up as 上下右左.
    ''' </summary>
    Public Shared Function 书写替换(ByVal S As 模板.流式排列) As String
        Dim R As String
        Select Case S
            Case 模板.流式排列.左右上下, 模板.流式排列.右左上下
                R = "横向书写"
            Case Else
                R = "纵向书写"
        End Select
        Return R
    End Function

End Class
