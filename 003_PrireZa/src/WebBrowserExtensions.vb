' Extension that turns script-error dialogs of a WPF WebBrowser on or off by reading its private
' _axIWebBrowser2 field through reflection and setting the Silent property on that COM object.
Imports System.Windows.Controls
Imports System.Reflection

Module WebBrowserExtensions
    <System.Runtime.CompilerServices.Extension()>
    Public Sub SuppressScriptErrors(ByVal webBrowser As WebBrowser, ByVal hide As Boolean)
        Dim fiComWebBrowser As FieldInfo = GetType(WebBrowser).GetField("_axIWebBrowser2", BindingFlags.Instance Or BindingFlags.NonPublic)
        If fiComWebBrowser Is Nothing Then
            Return
        End If
        Dim objComWebBrowser As Object = fiComWebBrowser.GetValue(webBrowser)
        ' The underlying COM object may still be Nothing, in which case nothing is changed.
        If objComWebBrowser Is Nothing Then
            Return
        End If
        objComWebBrowser.[GetType]().InvokeMember("Silent", BindingFlags.SetProperty, Nothing, objComWebBrowser, New Object() {hide})
    End Sub

End Module
