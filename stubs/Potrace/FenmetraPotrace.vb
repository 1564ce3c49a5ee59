' Stand-in for the FenmetraPotrace tracer (not on any registry): only the members CyvoTo calls.
' It traces dark regions into closed outlines of straight segments. The curve type is the caller's
' (CyvoTo.曲线, which this library cannot name), so it is created as T and filled by name.
Public Class FenmetraPotrace
    ''' <summary>Threshold 0–1: darker pixels are traced.</summary>
    Public Property 阈值 As Double = 0.5
    Public Property 噪点 As Integer = 2
    Public Property 公差 As Double = 0.2
    Public Property 角阈 As Double = 1.0
    Public Property 优化 As Boolean = True
    ''' <summary>Turn policy: 0 minority, 1 majority, 2 right, 3 black, 4 white.</summary>
    Public Property 策略 As Integer
    Private 黑白 As Boolean(,)

    Public Sub Clear()
        黑白 = Nothing
    End Sub

    ''' <summary>Binarises bm; when 描线 is set, adds one list of line curves (起点, 终点, 类型 0)
    ''' per closed border, each outline followed by its holes.</summary>
    Public Sub Potrace_Trace(Of T As New)(bm As Bitmap, 线 As List(Of List(Of T)), 描线 As Boolean)
        黑白 = 描边.二值化(bm, 阈值)
        If Not 描线 Then Return
        For Each 组 In 描边.分组(描边.描(黑白, 噪点, 策略))
            For Each 圈 In 组
                Dim l As New List(Of T)
                For i = 0 To 圈.点.Count - 1
                    Dim c As Object = New T
                    c.起点 = 圈.点(i)
                    c.终点 = 圈.点((i + 1) Mod 圈.点.Count)
                    c.类型 = 0
                    l.Add(CType(c, T))
                Next
                线.Add(l)
            Next
        Next
    End Sub

    ''' <summary>The last binarised picture, black on white (Nothing after Clear).</summary>
    Public Function getBT() As Bitmap
        If 黑白 Is Nothing Then Return Nothing
        Return 描边.成图(黑白, True)
    End Function
End Class
