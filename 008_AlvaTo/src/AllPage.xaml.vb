' Code-behind for a FlowDocument subclass whose content comes from markup.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents

Public Class AllPage
    Inherits System.Windows.Documents.FlowDocument

    Public Sub New()
        InitializeComponent()


    End Sub

End Class
