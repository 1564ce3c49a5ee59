Option Strict Off
Option Explicit On

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>  _
Partial Public Class Editor
    Inherits MoluControls.WindowBase
    Implements System.Windows.Markup.IComponentConnector
    
    '''<summary>
    '''TxtCon 控件。
    '''</summary>
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents TxtCon As System.Windows.Controls.TextBox
    
    '''<summary>
    '''LoadTxt 控件。
    '''</summary>
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents LoadTxt As MoluControls.MButton
    
    '''<summary>
    '''Crun 控件。
    '''</summary>
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents Crun As System.Windows.Controls.CheckBox
    
    Private _contentLoaded As Boolean
    
    '''<summary>
    '''InitializeComponent
    '''</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("PresentationBuildTasks", "4.0.0.0")>  _
    Public Sub InitializeComponent() Implements System.Windows.Markup.IComponentConnector.InitializeComponent
        If _contentLoaded Then
            Return
        End If
        _contentLoaded = true
        Dim resourceLocater As System.Uri = New System.Uri("/PrireZa;component/editor.xaml", System.UriKind.Relative)
        
        #ExternalSource("..\..\..\Windows\Editor.xaml",1)
        System.Windows.Application.LoadComponent(Me, resourceLocater)
        
        #End ExternalSource
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("PresentationBuildTasks", "4.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Never),  _
     Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1033:InterfaceMethodsShouldBeCallableByChildTypes"),  _
     Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Maintainability", "CA1502:AvoidExcessiveComplexity"),  _
     Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1800:DoNotCastUnnecessarily")>  _
    Sub System_Windows_Markup_IComponentConnector_Connect(ByVal connectionId As Integer, ByVal target As Object) Implements System.Windows.Markup.IComponentConnector.Connect
        If (connectionId = 1) Then
            Me.TxtCon = CType(target,System.Windows.Controls.TextBox)
            AddHandler Me.TxtCon.TextChanged, New System.Windows.Controls.TextChangedEventHandler(AddressOf Me.TxtCon_TextChanged)
            Return
        End If
        If (connectionId = 2) Then
            
            #ExternalSource("..\..\..\Windows\Editor.xaml",70)
            AddHandler CType(target,System.Windows.Input.CommandBinding).Executed, New System.Windows.Input.ExecutedRoutedEventHandler(AddressOf Me.CommandBinding_Executed)
            
            #End ExternalSource
            Return
        End If
        If (connectionId = 3) Then
            Me.LoadTxt = CType(target,MoluControls.MButton)
            AddHandler Me.LoadTxt.Click, New System.Windows.RoutedEventHandler(AddressOf Me.LoadTxt_Click)
            Return
        End If
        If (connectionId = 4) Then
            
            #ExternalSource("..\..\..\Windows\Editor.xaml",92)
            AddHandler CType(target,MoluControls.MButton).Click, New System.Windows.RoutedEventHandler(AddressOf Me.MButton_Click)
            
            #End ExternalSource
            Return
        End If
        If (connectionId = 5) Then
            
            #ExternalSource("..\..\..\Windows\Editor.xaml",96)
            AddHandler CType(target,MoluControls.MButton).Click, New System.Windows.RoutedEventHandler(AddressOf Me.MButton_Click_1)
            
            #End ExternalSource
            Return
        End If
        If (connectionId = 6) Then
            
            #ExternalSource("..\..\..\Windows\Editor.xaml",100)
            AddHandler CType(target,MoluControls.MButton).Click, New System.Windows.RoutedEventHandler(AddressOf Me.MButton_Click_2)
            
            #End ExternalSource
            Return
        End If
        If (connectionId = 7) Then
            
            #ExternalSource("..\..\..\Windows\Editor.xaml",104)
            AddHandler CType(target,MoluControls.MButton).Click, New System.Windows.RoutedEventHandler(AddressOf Me.MButton_Click_3)
            
            #End ExternalSource
            Return
        End If
        If (connectionId = 8) Then
            Me.Crun = CType(target,System.Windows.Controls.CheckBox)
            Return
        End If
        Me._contentLoaded = true
    End Sub
End Class
