' Panel that shows a command's title, explanation, format and example in four labels. When its use
' button is clicked, it hands back its separately stored 指令 string through 返回指令.
Imports System.Windows.Controls

Partial Public Class 指令面板
    Public Event 返回指令(m As String)
    ''' <summary>
    ''' These four properties store nothing themselves. Each reads and writes its label's Content
    ''' directly, and the getter converts it with CStr.
    ''' </summary>
    Public Property 标题 As String
        Get
            Return CStr(biaoti.Content)
        End Get
        Set(value As String)
            biaoti.Content = value
        End Set
    End Property

    Public Property 解释 As String
        Get
            Return CStr(jieshi.Content)
        End Get
        Set(value As String)
            jieshi.Content = value
        End Set
    End Property

    Public Property 格式 As String
        Get
            Return CStr(geshi.Content)
        End Get
        Set(value As String)
            geshi.Content = value
        End Set
    End Property
    Public Property 示例 As String
        Get
            Return CStr(shili.Content)
        End Get
        Set(value As String)
            shili.Content = value
        End Set
    End Property
    ''' <summary>
    ''' Kept apart from the labels, so changing the displayed text never changes what a click sends.
    ''' </summary>
    Public Property 指令 As String
    ''' <summary>
    ''' Raises 指令's value at click time, so a value assigned any time before the click is the one
    ''' sent.
    ''' </summary>
    Private Sub 使用_Click(sender As Object, e As Windows.RoutedEventArgs)
        RaiseEvent 返回指令(指令)
    End Sub
End Class
