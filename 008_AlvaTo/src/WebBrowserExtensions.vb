Imports System.Windows.Controls

Module WebBrowserExtensions
    ''' <summary>Hides WebBrowser Script Errors and Dialogs via reflection</summary>
    ''' <param name="webBrowser">The WebBrowser to modify</param>
    ''' <param name="hide">True to hide errors, False to show errors</param>
    ''' <remarks>Based on: http://stackoverflow.com/questions/2847391/hide-webbrowser-control-dialogues </remarks>

    <Runtime.CompilerServices.Extension()>
    Public Sub SuppressScriptErrors(ByVal webBrowser As WebBrowser, ByVal hide As Boolean)
        ' Reads a private field by name; if the field is absent, nothing changes and no error is
        ' raised.
        Dim fiComWebBrowser As Reflection.FieldInfo = GetType(WebBrowser).GetField("_axIWebBrowser2", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
        If fiComWebBrowser Is Nothing Then Exit Sub
        Dim objComWebBrowser As Object = fiComWebBrowser.GetValue(webBrowser)
        ' Nothing until the underlying browser object exists, so an early call has no effect.
        If objComWebBrowser Is Nothing Then Exit Sub
        objComWebBrowser.[GetType]().InvokeMember("Silent", Reflection.BindingFlags.SetProperty, Nothing, objComWebBrowser, New Object() {hide})
    End Sub
End Module
