' Shows a picture loaded from a file path, with a vector geometry parsed from a path string as a
' separate layer, and turns a double-click into the 返回指令 event tagged with Id and the control's
' Name.
Imports System.Windows.Controls
Partial Public Class MyImage
    Public Property Id As Long = 0

    Public Event 返回指令(ByVal 指令 As RalnoLio.模板.单元事件, ByVal 编号 As RalnoLio.模板.事件内容)
    Private _Img As String = ""
    Public Property Img As String
        Get
            Return _Img
        End Get
        Set(v As String)
            _Img = v
            Try
                ' An empty path clears the picture, a path whose file is missing leaves the
                ' previous picture in place, and any load error is swallowed.
                If v = "" Then 图片层.Source = Nothing
                If CyvoTo.文件.存在(v) Then
                    Using bmp As New System.Drawing.Bitmap(v)
                        图片层.Source = CyvoTo.BitMapUtilities.ToImageSource(bmp)
                    End Using
                End If
            Catch ex As Exception

            End Try

        End Set
    End Property
    Public Property 填充 As System.Windows.Media.Stretch
        Get
            Return 图片层.Stretch
        End Get
        Set(v As System.Windows.Media.Stretch)
            图片层.Stretch = v
        End Set
    End Property

    Public Property 数据 As String
        Get

            Return 矢量层.Data.ToString
        End Get
        Set(v As String)
            矢量层.Data = System.Windows.Media.Geometry.Parse(v)
        End Set
    End Property

    Private Sub 操作层_PreviewMouseDoubleClick(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)
        ' The event kind is always 绑定图形; only 编号 and 信息 vary.
        Dim s As New RalnoLio.模板.事件内容
        s.编号 = Id
        s.信息 = Me.Name
        RaiseEvent 返回指令(RalnoLio.模板.单元事件.绑定图形, s)
    End Sub
End Class
