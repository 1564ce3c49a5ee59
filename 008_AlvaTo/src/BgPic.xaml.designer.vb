Imports System

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class BgPic
    Inherits MoluControls.WindowBase
    Implements System.Windows.Markup.IComponentConnector
    
    #ExternalSource("..\..\Form\BgPic.xaml",13)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents RbList As System.Windows.Controls.StackPanel
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Form\BgPic.xaml",23)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents AddBgBtn As MoluControls.MButton
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Form\BgPic.xaml",31)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents PicView As MoluControls.FImage
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Form\BgPic.xaml",34)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents OPEN As System.Windows.Controls.TextBox
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Form\BgPic.xaml",36)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents Move_Ctrl As AlvaTo.MoveCtl
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Form\BgPic.xaml",41)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents Fangda As MoluControls.MButton
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Form\BgPic.xaml",42)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents Suoxiao As MoluControls.MButton
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Form\BgPic.xaml",43)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents Ran As MoluControls.MButton
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Form\BgPic.xaml",44)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents OLess As MoluControls.MButton
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Form\BgPic.xaml",45)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents OPlus As MoluControls.MButton
    
    #End ExternalSource
    
    
    #ExternalSource("..\..\Form\BgPic.xaml",46)
    <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1823:AvoidUnusedPrivateFields")>  _
    Friend WithEvents Del As MoluControls.MButton
    
    #End ExternalSource
    
    Private _contentLoaded As Boolean
    
    '''<summary>
    '''InitializeComponent
    '''</summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("PresentationBuildTasks", "4.0.0.0")>  _
    Public Sub InitializeComponent() Implements System.Windows.Markup.IComponentConnector.InitializeComponent
        If _contentLoaded Then
            Return
        End If
        _contentLoaded = true
        Dim resourceLocater As System.Uri = New System.Uri("/AlvaTo;component/form/bgpic.xaml", System.UriKind.Relative)
        
        #ExternalSource("..\..\Form\BgPic.xaml",1)
        System.Windows.Application.LoadComponent(Me, resourceLocater)
        
        #End ExternalSource
    End Sub
    
    <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("PresentationBuildTasks", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never),  _
     System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1033:InterfaceMethodsShouldBeCallableByChildTypes"),  _
     System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Maintainability", "CA1502:AvoidExcessiveComplexity"),  _
     System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1800:DoNotCastUnnecessarily")>  _
    Friend Function _CreateDelegate(ByVal delegateType As System.Type, ByVal handler As String) As System.Delegate
        Return System.Delegate.CreateDelegate(delegateType, Me, handler)
    End Function
    
    '''<summary>
    '''Connect
    '''</summary>
    <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("PresentationBuildTasks", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Never),  _
     System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1033:InterfaceMethodsShouldBeCallableByChildTypes"),  _
     System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Maintainability", "CA1502:AvoidExcessiveComplexity"),  _
     System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1800:DoNotCastUnnecessarily")>  _
    Public Sub Connect(ByVal connectionId As Integer, ByVal target As Object) Implements System.Windows.Markup.IComponentConnector.Connect
        If (connectionId = 1) Then
            Me.RbList = CType(target,System.Windows.Controls.StackPanel)
            Return
        End If
        If (connectionId = 2) Then
            Me.AddBgBtn = CType(target,MoluControls.MButton)
            AddHandler Me.AddBgBtn.Click, AddressOf Me.MButton_Click
            Return
        End If
        If (connectionId = 3) Then
            Me.PicView = CType(target,MoluControls.FImage)
            Return
        End If
        If (connectionId = 4) Then
            Me.OPEN = CType(target,System.Windows.Controls.TextBox)
            Return
        End If
        If (connectionId = 5) Then
            Me.Move_Ctrl = CType(target,AlvaTo.MoveCtl)
            AddHandler Me.Move_Ctrl.Loaded, AddressOf Me.Move_Ctrl_Loaded
            AddHandler Me.Move_Ctrl.ReMove, AddressOf Me.MoveCtl_ReMove
            Return
        End If
        If (connectionId = 6) Then
            Me.Fangda = CType(target,MoluControls.MButton)
            AddHandler Me.Fangda.PreviewMouseDown, AddressOf Me.Fangda_PreviewMouseDown
            AddHandler Me.Fangda.PreviewMouseUp, AddressOf Me.Fangda_MouseUp
            Return
        End If
        If (connectionId = 7) Then
            Me.Suoxiao = CType(target,MoluControls.MButton)
            AddHandler Me.Suoxiao.PreviewMouseDown, AddressOf Me.Suoxiao_PreviewMouseDown
            AddHandler Me.Suoxiao.PreviewMouseUp, AddressOf Me.Fangda_MouseUp
            Return
        End If
        If (connectionId = 8) Then
            Me.Ran = CType(target,MoluControls.MButton)
            AddHandler Me.Ran.PreviewMouseDown, AddressOf Me.Ran_PreviewMouseDown
            AddHandler Me.Ran.PreviewMouseUp, AddressOf Me.Fangda_MouseUp
            Return
        End If
        If (connectionId = 9) Then
            Me.OLess = CType(target,MoluControls.MButton)
            AddHandler Me.OLess.PreviewMouseDown, AddressOf Me.OLess_PreviewMouseDown
            AddHandler Me.OLess.PreviewMouseUp, AddressOf Me.Fangda_MouseUp
            Return
        End If
        If (connectionId = 10) Then
            Me.OPlus = CType(target,MoluControls.MButton)
            AddHandler Me.OPlus.PreviewMouseDown, AddressOf Me.OPlus_PreviewMouseDown
            AddHandler Me.OPlus.PreviewMouseUp, AddressOf Me.Fangda_MouseUp
            Return
        End If
        If (connectionId = 11) Then
            Me.Del = CType(target,MoluControls.MButton)
            Return
        End If
        Me._contentLoaded = true
    End Sub
End Class
