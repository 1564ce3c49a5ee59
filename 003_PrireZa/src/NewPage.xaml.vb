' Page sized at construction to Com.IS0A4's media width and height.
Imports System.Windows.Controls

Partial Public Class NewPage
    Inherits Page
    Public Sub New()
        ' 此调用是设计器所必需的。
        InitializeComponent()
        ' 在 InitializeComponent() 调用之后添加任何初始化。
        Me.Width = Com.IS0A4.Width.Value
        Me.Height = Com.IS0A4.Height.Value
    End Sub
End Class
