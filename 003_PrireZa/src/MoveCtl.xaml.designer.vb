Option Strict Off
Option Explicit On

'''<summary>
'''MoveCtl
'''</summary>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>  _
Partial Public Class MoveCtl
    Inherits System.Windows.Controls.UserControl
    Implements System.Windows.Markup.IComponentConnector
    
    '''<summary>
    '''TopM 控件。
    '''</summary>
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents TopM As MoluControls.MButton
    
    '''<summary>
    '''LeftM 控件。
    '''</summary>
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents LeftM As MoluControls.MButton
    
    '''<summary>
    '''RightM 控件。
    '''</summary>
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents RightM As MoluControls.MButton
    
    '''<summary>
    '''BottomM 控件。
    '''</summary>
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents BottomM As MoluControls.MButton
    
    '''<summary>
    '''MStr 控件。
    '''</summary>
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents MStr As System.Windows.Controls.Label
    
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
        Dim resourceLocater As System.Uri = New System.Uri("/PrireZa;component/control/movectl.xaml", System.UriKind.Relative)
        
        #ExternalSource("..\..\..\Control\MoveCtl.xaml",1)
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
            Me.TopM = CType(target,MoluControls.MButton)
            AddHandler Me.TopM.PreviewMouseDown, New System.Windows.Input.MouseButtonEventHandler(AddressOf Me.TopM_PreviewMouseDown)
            AddHandler Me.TopM.PreviewMouseUp, New System.Windows.Input.MouseButtonEventHandler(AddressOf Me.TopM_PreviewMouseUp)
            Return
        End If
        If (connectionId = 2) Then
            Me.LeftM = CType(target,MoluControls.MButton)
            AddHandler Me.LeftM.PreviewMouseDown, New System.Windows.Input.MouseButtonEventHandler(AddressOf Me.LeftM_PreviewMouseDown)
            AddHandler Me.LeftM.PreviewMouseUp, New System.Windows.Input.MouseButtonEventHandler(AddressOf Me.TopM_PreviewMouseUp)
            Return
        End If
        If (connectionId = 3) Then
            Me.RightM = CType(target,MoluControls.MButton)
            AddHandler Me.RightM.PreviewMouseDown, New System.Windows.Input.MouseButtonEventHandler(AddressOf Me.RightM_PreviewMouseDown)
            AddHandler Me.RightM.PreviewMouseUp, New System.Windows.Input.MouseButtonEventHandler(AddressOf Me.TopM_PreviewMouseUp)
            Return
        End If
        If (connectionId = 4) Then
            Me.BottomM = CType(target,MoluControls.MButton)
            AddHandler Me.BottomM.PreviewMouseDown, New System.Windows.Input.MouseButtonEventHandler(AddressOf Me.BottomM_PreviewMouseDown)
            AddHandler Me.BottomM.PreviewMouseUp, New System.Windows.Input.MouseButtonEventHandler(AddressOf Me.TopM_PreviewMouseUp)
            Return
        End If
        If (connectionId = 5) Then
            Me.MStr = CType(target,System.Windows.Controls.Label)
            AddHandler Me.MStr.PreviewMouseUp, New System.Windows.Input.MouseButtonEventHandler(AddressOf Me.MStr_PreviewMouseUp)
            Return
        End If
        Me._contentLoaded = true
    End Sub
End Class
