' Declares a WPF control with no drawing code that stores path markup, position and scale values,
' three Visibility switches, a Size, a Thickness offset, a fill Brush, opacities and text settings
' as dependency properties for a template to bind. The static constructor keys the default style
' to pathCh, so the template is found by type. Every wrapper only passes through GetValue and
' SetValue, and nothing here validates a value or reacts to a change.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Media

Public Class pathCh
    Inherits Control

    Public Shared ReadOnly XProperty As DependencyProperty = DependencyProperty.Register("X", GetType(Double), GetType(pathCh), New PropertyMetadata(0.0))
    Public Shared ReadOnly YProperty As DependencyProperty = DependencyProperty.Register("Y", GetType(Double), GetType(pathCh), New PropertyMetadata(0.0))
    Public Shared ReadOnly ScaleXProperty As DependencyProperty = DependencyProperty.Register("ScaleX", GetType(Double), GetType(pathCh), New PropertyMetadata(0.0))
    Public Shared ReadOnly ScaleYProperty As DependencyProperty = DependencyProperty.Register("ScaleY", GetType(Double), GetType(pathCh), New PropertyMetadata(0.0))
    ''' <summary>
    ''' The default is WPF path markup made of three closed subpaths, each begun with M and ended
    ''' with Z, using quadratic Q and straight L segments. A few Y coordinates are negative, for
    ''' example -24, so the shape extends above y = 0.
    ''' </summary>
    Public Shared ReadOnly DataProperty As DependencyProperty = DependencyProperty.Register("Data", GetType(String), GetType(pathCh), New PropertyMetadata("M 520 688 Q 758 710 827 705 Q 920 702 927 705 Q 927 706 929 707 Q 936 722 923 735 Q 848 801 781 778 Q 673 757 477 733 Q 173 697 130 695 Q 123 696 116 695 Q 101 695 100 683 Q 99 670 120 654 Q 138 641 172 629 Q 184 625 203 633 Q 219 640 294 653 Q 376 674 478 684 L 520 688 ZM 544 524 Q 544 642 547 654 Q 551 667 541 675 Q 534 682 520 688 L 478 684 Q 499 648 485 268 Q 473 39 480 22 Q 486 6 498 -8 Q 511 -24 523 -5 Q 553 53 546 104 Q 540 161 544 492 L 544 524 ZM 544 492 Q 620 446 712 378 Q 733 360 749 359 Q 759 359 765 371 Q 775 387 753 430 Q 723 493 544 524 L 544 492 Z"))
    ''' <summary>
    ''' This field is registered under the name Hixian, and XAML, bindings and styles resolve that
    ''' registered name, which matches the Hixian wrapper below. With no metadata given, the default
    ''' is the type's default value, Visibility.Visible.
    ''' </summary>
    Public Shared ReadOnly HuixianProperty As DependencyProperty = DependencyProperty.Register("Hixian", GetType(Visibility), GetType(pathCh))
    Public Shared ReadOnly MixianProperty As DependencyProperty = DependencyProperty.Register("Mixian", GetType(Visibility), GetType(pathCh))
    ''' <summary>
    ''' This field is registered under the name Tixian, which matches the Tixian wrapper, and its
    ''' default is also Visibility.Visible.
    ''' </summary>
    Public Shared ReadOnly TianxianProperty As DependencyProperty = DependencyProperty.Register("Tixian", GetType(Visibility), GetType(pathCh))
    ''' <summary>
    ''' With no metadata given, Hui defaults to the Size structure's default of 0 by 0, not
    ''' Size.Empty.
    ''' </summary>
    Public Shared ReadOnly HuiProperty As DependencyProperty = DependencyProperty.Register("Hui", GetType(Size), GetType(pathCh))
    Public Shared ReadOnly WeiyiProperty As DependencyProperty = DependencyProperty.Register("Weiyi", GetType(Thickness), GetType(pathCh), New FrameworkPropertyMetadata(New Thickness(0, 0, 0, 0)))
    ''' <summary>
    ''' Brushes.Black is frozen, so a single shared brush can serve as the Fill default for every
    ''' instance.
    ''' </summary>
    Public Shared ReadOnly FillProperty As DependencyProperty = DependencyProperty.Register("Fill", GetType(Brush), GetType(pathCh), New FrameworkPropertyMetadata(Brushes.Black))
    Public Shared ReadOnly DigOpcProperty As DependencyProperty = DependencyProperty.Register("DigOpc", GetType(Double), GetType(pathCh), New FrameworkPropertyMetadata(1.0))
    ''' <summary>
    ''' This field is registered under the name WinOpc, so bindings use WinOpc, which is also the
    ''' name of the wrapper that reads and writes this field.
    ''' </summary>
    Public Shared ReadOnly WenOpcProperty As DependencyProperty = DependencyProperty.Register("WinOpc", GetType(Double), GetType(pathCh), New FrameworkPropertyMetadata(1.0))
    Public Shared ReadOnly IsPathProperty As DependencyProperty = DependencyProperty.Register("IsPath", GetType(Boolean), GetType(pathCh), New FrameworkPropertyMetadata(True))
    ''' <summary>
    ''' Str starts as a single space, not an empty string.
    ''' </summary>
    Public Shared ReadOnly StrProperty As DependencyProperty = DependencyProperty.Register("Str", GetType(String), GetType(pathCh), New FrameworkPropertyMetadata(" "))
    ''' <summary>
    ''' Here Stroke is a Double defaulting to 0.0, whereas Pbox's Stroke is a Brush, so a binding
    ''' shared between the two controls can't assume one type.
    ''' </summary>
    Public Shared ReadOnly StrokeProperty As DependencyProperty = DependencyProperty.Register("Stroke", GetType(Double), GetType(pathCh), New PropertyMetadata(0.0))
    Public Shared ReadOnly FsizeProperty As DependencyProperty = DependencyProperty.Register("Fsize", GetType(Double), GetType(pathCh), New PropertyMetadata(0.0))
    Public Shared ReadOnly KLineProperty As DependencyProperty = DependencyProperty.Register("KLine", GetType(Double), GetType(pathCh), New FrameworkPropertyMetadata(0.5))


#Region "属性"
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
            SetValue(DataProperty, value)
        End Set
    End Property
    ''' <summary>
    ''' 虚线显示样式
    ''' </summary>
    ''' <returns></returns>
    Public Property Hixian As Visibility
        Get
            Return GetValue(HuixianProperty)
        End Get
        Set(value As Visibility)
            SetValue(HuixianProperty, value)
        End Set
    End Property
    Public Property Mixian As Visibility
        Get
            Return GetValue(MixianProperty)
        End Get
        Set(value As Visibility)
            SetValue(MixianProperty, value)
        End Set
    End Property
    Public Property Tixian As Visibility
        Get
            Return GetValue(TianxianProperty)
        End Get
        Set(value As Visibility)
            SetValue(TianxianProperty, value)
        End Set
    End Property

    Public Property Hui As Size
        Get
            Dim bc = GetValue(HuiProperty)
            ' Size is a structure, so returning Nothing converts to a 0 by 0 Size, the same as the
            ' property's default.
            If bc Is Nothing Then Return Nothing
            Return bc
        End Get
        Set(value As Size)
            SetValue(HuiProperty, value)
        End Set
    End Property

    Public Property Weiyi As Thickness
        Get
            Dim tmp As Object = GetValue(WeiyiProperty)
            ' Returning Nothing here converts to a Thickness of 0 on every side, which matches the
            ' registered default.
            If tmp Is Nothing Then Return Nothing '默认值  
            Return tmp
        End Get
        Set(value As Thickness)
            SetValue(WeiyiProperty, value)
        End Set
    End Property

    Public Property Fill As Media.Brush
        Get
            Return GetValue(FillProperty)
        End Get
        Set(value As Media.Brush)
            SetValue(FillProperty, value)
        End Set
    End Property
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
            ' Reads and writes WenOpcProperty, so WinOpc in code and a binding to WinOpc in XAML
            ' reach the same stored value.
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
    Public Property Stroke As Double
        Get
            Return GetValue(StrokeProperty)
        End Get
        Set(value As Double)
            SetValue(StrokeProperty, value)
        End Set
    End Property
    ''' <summary>
    ''' Fsize is stored apart from the inherited FontSize and starts at 0.0.
    ''' </summary>
    Public Property Fsize As Double
        Get
            Return GetValue(FsizeProperty)
        End Get
        Set(value As Double)
            SetValue(FsizeProperty, value)
        End Set
    End Property
    Public Property KLine As Double
        Get
            Return GetValue(KLineProperty)
        End Get
        Set(value As Double)
            SetValue(KLineProperty, value)
        End Set
    End Property


#End Region
    Shared Sub New()
        ' Sets the default style key to pathCh, so WPF applies a theme style keyed by this type
        ' rather than Control's style.
        DefaultStyleKeyProperty.OverrideMetadata(GetType(pathCh), New FrameworkPropertyMetadata(GetType(pathCh)))
    End Sub

End Class
