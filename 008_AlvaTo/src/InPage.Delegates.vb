Imports System.Windows.Controls, System.Windows.Media.Animation, System.Windows.Shapes, System.Runtime.InteropServices, System.Text
Imports System.Windows.Input, System.Windows, System.Windows.Media
Partial Public Class InPage
    Inherits UserControl

    ''' <summary>
    ''' These delegate types are Public and nested in InPage, so code elsewhere names them as
    ''' InPage.FillFAP, InPage.ReTemplateEventHandler and so on; a method assigned to one must be
    ''' callable with that parameter list.
    ''' </summary>
    Public Delegate Sub FillFAP(s As String)
    ''' <summary>
    ''' ReActionEventHandler and ReTemplateEventHandler both carry a RalnoLio.Page; the template
    ''' one adds a string.
    ''' </summary>
    Public Delegate Sub ReActionEventHandler(P As RalnoLio.Page)
    Public Delegate Sub ReDeltaEventHandler(i As Integer)
    Public Delegate Sub ReMoreEventHandler(A As String)
    Public Delegate Sub ReTemplateEventHandler(p As RalnoLio.Page, m As String)

End Class
