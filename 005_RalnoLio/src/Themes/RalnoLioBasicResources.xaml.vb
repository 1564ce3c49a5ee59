Imports System.Windows
Imports System.Windows.Controls

''' <summary>
''' The resources RalnoLio's controls find by key; 008 binds to 锚点 through an instance keyed
''' "RalnoLioBasicResources".
''' </summary>
Partial Public Class RalnoLioBasicResources
    Inherits ResourceDictionary

    Public Sub New()
        InitializeComponent()
    End Sub

    Public ReadOnly Property 锚点 As ControlTemplate
        Get
            Return TryCast(Me("锚点"), ControlTemplate)
        End Get
    End Property
End Class
