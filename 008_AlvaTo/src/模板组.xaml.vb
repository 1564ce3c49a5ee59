''' <summary>
''' 模板组.xaml 的交互逻辑
''' </summary>
Partial Public Class 模板组
    Inherits System.Windows.Controls.UserControl

    Public Sub New()
        '此调用是设计器所必需的。
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Reads and writes the text of 模板名称. If the setter throws, the exception is swallowed and the
    ''' previous text stays.
    ''' </summary>
    Public Property 名称() As String
        Get
            Return 模板名称.Text
        End Get
        Set(ByVal value As String)
            Try
                模板名称.Text = value
            Catch ex As Exception

            End Try

        End Set
    End Property


    ''' <summary>
    ''' Follows the same pattern as 名称, backed by 模板类型.
    ''' </summary>
    Public Property 类型() As String
        Get
            Return 模板类型.Text
        End Get
        Set(ByVal value As String)
            Try
                模板类型.Text = value
            Catch ex As Exception

            End Try

        End Set
    End Property

    Public Event ReDelta(ByVal i As Integer)
    Private Sub ScrollViewer_PreviewMouseWheel(sender As Object, e As System.Windows.Input.MouseWheelEventArgs)
        ' Delta / 4 gives a Double that CInt rounds to the nearest even integer. One standard
        ' notch of 120 becomes 30, and -120 becomes -30.
        RaiseEvent ReDelta(CInt(e.Delta / 4))
    End Sub
End Class
