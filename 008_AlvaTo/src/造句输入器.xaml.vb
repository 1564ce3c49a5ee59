' Provides a reusable window for editing a card's sentence text. Assigning 卡 loads its 造句 into
' Input, and the button writes the edited text back and raises ReCard with the card and the
' caller-set 编号 and 序号. Closing is cancelled and replaced by Hide, so one instance can be shown
' again.
Imports System.Windows

Partial Public Class 造句输入器
    Inherits FenmetraControls.WindowBase

    '公开属性
    Public Property 编号 As Long = 0
    Public Property 序号 As Integer = 0

    '公开事件
    Public Event ReCard(c As CyvoTo.Card, id As Long, X As Integer)

    '私有变量
    Dim _卡 As New CyvoTo.Card

    Public Property 卡 As CyvoTo.Card
        Get
            Return _卡
        End Get
        Set(value As CyvoTo.Card)
            _卡 = value
            ' The text box is refreshed only here, so later changes to the card show up only after
            ' the card is reassigned.
            SetJu()
        End Set
    End Property

    '构造函数
    Public Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。

    End Sub

    ''' <summary>
    ''' 设置句子输入框内容
    ''' </summary>
    Private Sub SetJu()
        Input.Text = 卡.造句
    End Sub
    Private Sub 造句输入器_Closing(sender As Object, e As ComponentModel.CancelEventArgs) Handles Me.Closing
        Hide()
        e.Cancel = True
    End Sub

    Private Sub MButton_Click(sender As Object, e As RoutedEventArgs)
        Hide()
        Dim ci As String = Input.Text
        Trace.WriteLine(CyvoTo.Tlog.类名 & ci)
        卡.造句 = ci
        RaiseEvent ReCard(卡, 编号, 序号)
    End Sub

    Private Sub MeIsVisibleChanged(sender As Object, e As DependencyPropertyChangedEventArgs) Handles Me.IsVisibleChanged
        If Visibility = Visibility.Visible Then
            Topmost = True
        Else
            Topmost = False
        End If
    End Sub

End Class
