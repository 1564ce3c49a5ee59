' Declares a WPF control that has no layout or drawing code; it only stores values for a style or
' template to bind. Each wrapper property passes through SetValue into the WPF property store and
' reads back through GetValue, so a setter, a binding and a template all see the same value. The
' stored values are numbers, strings, a Thickness offset, opacities, flags, a stroke Brush and
' dash patterns. No property has change callbacks, validation or coercion, so every value is
' stored exactly as given and nothing in this class reacts when one changes.
Imports CyvoTo.MP
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Media

Public Class Pbox
    Inherits Control

    ''' <summary>
    ''' Each default must box to the exact registered type. Here 0 is an Integer for an Integer
    ''' property, while the Double properties use 0.0 or 1.0, because Register throws
    ''' ArgumentException when a Double property is given an Integer default such as 0.
    ''' </summary>
    Public Shared ReadOnly IdProperty As DependencyProperty = DependencyProperty.Register("Id", GetType(Integer), GetType(Pbox), New FrameworkPropertyMetadata(0))
    Public Shared ReadOnly XProperty As DependencyProperty = DependencyProperty.Register("X", GetType(Double), GetType(Pbox), New PropertyMetadata(0.0))
    Public Shared ReadOnly YProperty As DependencyProperty = DependencyProperty.Register("Y", GetType(Double), GetType(Pbox), New PropertyMetadata(0.0))
    ''' <summary>
    ''' Both scale factors start at 0.0, while DigOpc, WinOpc and WenOpc below start at 1.0, so a
    ''' fresh instance carries zero for these two until they are set.
    ''' </summary>
    Public Shared ReadOnly ScaleXProperty As DependencyProperty = DependencyProperty.Register("ScaleX", GetType(Double), GetType(Pbox), New PropertyMetadata(0.0))
    Public Shared ReadOnly ScaleYProperty As DependencyProperty = DependencyProperty.Register("ScaleY", GetType(Double), GetType(Pbox), New PropertyMetadata(0.0))
    Public Shared ReadOnly DataProperty As DependencyProperty = DependencyProperty.Register("Data", GetType(String), GetType(Pbox), New PropertyMetadata(""))
    Public Shared ReadOnly FWidthProperty As DependencyProperty = DependencyProperty.Register("FWidth", GetType(Double), GetType(Pbox), New PropertyMetadata(0.0))
    Public Shared ReadOnly FHeightProperty As DependencyProperty = DependencyProperty.Register("FHeight", GetType(Double), GetType(Pbox), New PropertyMetadata(0.0))
    Public Shared ReadOnly CtopProperty As DependencyProperty = DependencyProperty.Register("Ctop", GetType(Double), GetType(Pbox), New PropertyMetadata(0.0))
    Public Shared ReadOnly DigeProperty As DependencyProperty = DependencyProperty.Register("Dige", GetType(String), GetType(Pbox), New PropertyMetadata(""))
    Public Shared ReadOnly XugeProperty As DependencyProperty = DependencyProperty.Register("Xuge", GetType(String), GetType(Pbox), New PropertyMetadata(""))
    Public Shared ReadOnly Xuge1Property As DependencyProperty = DependencyProperty.Register("Xuge1", GetType(String), GetType(Pbox), New PropertyMetadata(""))
    ''' <summary>
    ''' The default Thickness is a structure with 0 on all four sides. Reading Weiyi unboxes a copy,
    ''' so changing the returned Thickness leaves the stored value alone; assign it back through the
    ''' property to change it.
    ''' </summary>
    Public Shared ReadOnly WeiyiProperty As DependencyProperty = DependencyProperty.Register("Weiyi", GetType(Thickness), GetType(Pbox), New FrameworkPropertyMetadata(New Thickness(0, 0, 0, 0)))
    ''' <summary>
    ''' FrameworkPropertyMetadata is given only a default value and no option flags. A change
    ''' therefore doesn't mark measure, arrange or render as affected on its own, and only template
    ''' bindings pick it up.
    ''' </summary>
    Public Shared ReadOnly EnableProperty As DependencyProperty = DependencyProperty.Register("Enable", GetType(Boolean), GetType(Pbox), New FrameworkPropertyMetadata(True))
    Public Shared ReadOnly DigOpcProperty As DependencyProperty = DependencyProperty.Register("DigOpc", GetType(Double), GetType(Pbox), New FrameworkPropertyMetadata(1.0))
    Public Shared ReadOnly WinOpcProperty As DependencyProperty = DependencyProperty.Register("WinOpc", GetType(Double), GetType(Pbox), New FrameworkPropertyMetadata(1.0))
    Public Shared ReadOnly WenOpcProperty As DependencyProperty = DependencyProperty.Register("WenOpc", GetType(Double), GetType(Pbox), New FrameworkPropertyMetadata(1.0))
    Public Shared ReadOnly IsPathProperty As DependencyProperty = DependencyProperty.Register("IsPath", GetType(Boolean), GetType(Pbox), New FrameworkPropertyMetadata(True))
    ''' <summary>
    ''' Str starts as a one-character string, while Data, Dige, Xuge and Xuge1 above start as empty
    ''' strings.
    ''' </summary>
    Public Shared ReadOnly StrProperty As DependencyProperty = DependencyProperty.Register("Str", GetType(String), GetType(Pbox), New FrameworkPropertyMetadata("去"))
    ''' <summary>
    ''' Brushes.Black is a frozen shared brush, so one instance can safely serve as the default for
    ''' every Pbox. It can't be modified through Stroke; assign a different brush to change the
    ''' color.
    ''' </summary>
    Public Shared ReadOnly StrokeProperty As DependencyProperty = DependencyProperty.Register("Stroke", GetType(Brush), GetType(Pbox), New FrameworkPropertyMetadata(Brushes.Black))
    Public Shared ReadOnly FsizeProperty As DependencyProperty = DependencyProperty.Register("Fsize", GetType(Double), GetType(Pbox), New PropertyMetadata(0.0))
    Public Shared ReadOnly KLineProperty As DependencyProperty = DependencyProperty.Register("KLine", GetType(Double), GetType(Pbox), New FrameworkPropertyMetadata(0.5))
    ''' <summary>
    ''' Dash patterns are kept as comma-separated text, for example 8,8 for a dash of 8 and a gap of
    ''' 8. Used as a StrokeDashArray, those lengths are multiples of the stroke thickness. Dash1
    ''' uses the shorter 2,2.
    ''' </summary>
    Public Shared ReadOnly DashArrayProperty As DependencyProperty = DependencyProperty.Register("DashArray", GetType(String), GetType(Pbox), New PropertyMetadata("8,8"))
    Public Shared ReadOnly Dash1Property As DependencyProperty = DependencyProperty.Register("Dash1", GetType(String), GetType(Pbox), New PropertyMetadata("2,2"))
    Public Shared ReadOnly DLineProperty As DependencyProperty = DependencyProperty.Register("DLine", GetType(Double), GetType(Pbox), New FrameworkPropertyMetadata(0.5))
    Public Shared ReadOnly ShiTiProperty As DependencyProperty = DependencyProperty.Register("ShiTi", GetType(Boolean), GetType(Pbox), New FrameworkPropertyMetadata(True))
    ''' <summary>
    ''' ShiTi starts True and Lock starts False; neither flag is read anywhere in this class.
    ''' </summary>
    Public Shared ReadOnly LockProperty As DependencyProperty = DependencyProperty.Register("Lock", GetType(Boolean), GetType(Pbox), New FrameworkPropertyMetadata(False))

#Region "属性"
    ''' <summary>
    ''' 虚线ID
    ''' </summary>
    ''' <returns></returns>
    Public Property Id As Integer
        Get
            ' GetValue returns Object, and every getter here relies on VB's implicit narrowing
            ' from Object, which compiles only with Option Strict Off. The registered type
            ' guarantees that the stored value converts.
            Return GetValue(IdProperty)
        End Get
        Set(value As Integer)
            ' A local value set here outranks any style setter for Id and raises WPF change
            ' notification, so bound template elements update.
            SetValue(IdProperty, value)
        End Set
    End Property


    ''' <summary>
    ''' 旋转X中心
    ''' </summary>
    ''' <returns></returns>
    Public Property X As Double
        Get
            Return GetValue(XProperty)
        End Get
        Set(value As Double)
            SetValue(XProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' 旋转Y中心
    ''' </summary>
    ''' <returns></returns>
    Public Property Y As Double
        Get
            Return GetValue(YProperty)
        End Get
        Set(value As Double)
            SetValue(YProperty, value)
        End Set
    End Property


    ''' <summary>
    ''' 缩放比例X
    ''' </summary>
    ''' <returns></returns>
    Public Property ScaleX As Double
        Get
            Return GetValue(ScaleXProperty)
        End Get
        Set(value As Double)
            SetValue(ScaleXProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' 缩放比例Y
    ''' </summary>
    ''' <returns></returns>
    Public Property ScaleY As Double
        Get
            Return GetValue(ScaleYProperty)
        End Get
        Set(value As Double)
            SetValue(ScaleYProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' 字符画指令集
    ''' </summary>
    ''' <returns></returns>
    Public Property Data As String
        Get
            Return GetValue(DataProperty)
        End Get
        Set(value As String)
            ' InStr returns the 1-based position of NOPATH, or 0 when it is absent or the value is
            ' Nothing. Both branches store the value unchanged, so the check doesn't alter what
            ' Data holds.
            If InStr(value, "NOPATH") > 0 Then
                SetValue(DataProperty, value)

            Else
                SetValue(DataProperty, value)
            End If

        End Set
    End Property

    ''' <summary>
    ''' FWidth and FHeight are separate from the inherited Width and Height, so setting them doesn't
    ''' change the control's layout size.
    ''' </summary>
    Public Property FWidth As Double
        Get
            Return GetValue(FWidthProperty)
        End Get
        Set(value As Double)
            SetValue(FWidthProperty, value)
        End Set
    End Property

    Public Property FHeight As Double
        Get
            Return GetValue(FHeightProperty)
        End Get
        Set(value As Double)
            SetValue(FHeightProperty, value)
        End Set
    End Property

    Public Property Ctop As Double
        Get
            Return GetValue(CtopProperty)
        End Get
        Set(value As Double)
            SetValue(CtopProperty, value)
        End Set
    End Property
    Public Property Dige As String
        Get
            Return GetValue(DigeProperty)
        End Get
        Set(value As String)
            SetValue(DigeProperty, value)
        End Set
    End Property

    Public Property Xuge As String
        Get
            Return GetValue(XugeProperty)
        End Get
        Set(value As String)
            SetValue(XugeProperty, value)
        End Set
    End Property
    Public Property Xuge1 As String
        Get
            Return GetValue(Xuge1Property)
        End Get
        Set(value As String)
            SetValue(Xuge1Property, value)
        End Set
    End Property

    Public Property Weiyi As Thickness
        Get
            ' Returning Nothing from a Thickness property yields a Thickness of 0 on every side,
            ' which matches the registered default.
            Dim tmp As Object = GetValue(WeiyiProperty)
            If tmp Is Nothing Then Return Nothing '默认值  
            Return tmp
        End Get
        Set(value As Thickness)
            SetValue(WeiyiProperty, value)
        End Set
    End Property
    ''' <summary>
    ''' Enable is a flag separate from the inherited IsEnabled. Setting it False doesn't by itself
    ''' stop input to the control.
    ''' </summary>
    Public Property Enable As Boolean
        Get
            Return GetValue(EnableProperty)
        End Get
        Set(value As Boolean)
            SetValue(EnableProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' No coercion is registered for DigOpc, WinOpc or WenOpc, so values outside 0 to 1 are stored
    ''' as given.
    ''' </summary>
    Public Property DigOpc As Double
        Get
            Return GetValue(DigOpcProperty)
        End Get
        Set(value As Double)
            SetValue(DigOpcProperty, value)
        End Set
    End Property

    Public Property WinOpc As Double
        Get
            Return GetValue(WinOpcProperty)
        End Get
        Set(value As Double)
            SetValue(WinOpcProperty, value)
        End Set
    End Property

    Public Property WenOpc As Double
        Get
            Return GetValue(WenOpcProperty)
        End Get
        Set(value As Double)
            SetValue(WenOpcProperty, value)
        End Set
    End Property

    Public Property IsPath As Boolean
        Get
            Return GetValue(IsPathProperty)
        End Get
        Set(value As Boolean)
            SetValue(IsPathProperty, value)
        End Set
    End Property
    Public Property Str As String
        Get
            Return GetValue(StrProperty)
        End Get
        Set(value As String)
            SetValue(StrProperty, value)
        End Set
    End Property
    ''' <summary>
    ''' 字符画颜色
    ''' </summary>
    ''' <returns></returns>
    Public Property Stroke As Brush
        Get
            Return GetValue(StrokeProperty)
        End Get
        Set(value As Brush)
            SetValue(StrokeProperty, value)
        End Set
    End Property
    ''' <summary>
    ''' Fsize is stored apart from the inherited FontSize and starts at 0.0; changing one doesn't
    ''' change the other.
    ''' </summary>
    Public Property Fsize As Double
        Get
            Return GetValue(FsizeProperty)
        End Get
        Set(value As Double)
            SetValue(FsizeProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' KLine and DLine both start at 0.5 and are plain Doubles, with no lower bound enforced.
    ''' </summary>
    Public Property KLine As Double
        Get
            Return GetValue(KLineProperty)
        End Get
        Set(value As Double)
            SetValue(KLineProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' 虚线显示样式
    ''' </summary>
    ''' <returns></returns>
    Public Property DashArray As String
        Get
            Return GetValue(DashArrayProperty)
        End Get
        Set(value As String)
            SetValue(DashArrayProperty, value)
        End Set
    End Property

    Public Property Dash1 As String
        Get
            Return GetValue(Dash1Property)
        End Get
        Set(value As String)
            SetValue(Dash1Property, value)
        End Set
    End Property

    Public Property DLine As Double
        Get
            Return GetValue(DLineProperty)
        End Get
        Set(value As Double)
            SetValue(DLineProperty, value)
        End Set
    End Property

    Public Property ShiTi As Boolean
        Get
            Return GetValue(ShiTiProperty)
        End Get
        Set(value As Boolean)
            SetValue(ShiTiProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Lock is only stored. No code in this class blocks setters or input while it is True.
    ''' </summary>
    Public Property Lock As Boolean
        Get
            Return GetValue(LockProperty)
        End Get
        Set(value As Boolean)
            SetValue(LockProperty, value)
        End Set
    End Property


#End Region

End Class
