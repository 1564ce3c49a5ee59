Namespace CyvoTo
    Public Class CnColors
        ''' <summary>
        ''' The 颜色.中国 palette as "反色|名称|颜色" entries joined by ",", colours as #AARRGGBB, e.g.
        ''' "#FF000000|白|#FFFFFFFF".
        ''' </summary>
        Public ReadOnly Property ColorStr As String
            Get
                Return String.Join(",", 颜色.中国.列表().Select(Function(c) c.反色.ToString() & "|" & c.名称 & "|" & c.颜色.ToString()))
            End Get
        End Property
    End Class
End Namespace
