' Holds MainPanel's colour properties and the routines that push colour, grid, writing direction,
' typeface and content changes into the boxes in MainBox. Each routine reads Ptype, the name of
' the active layout, and walks MainBox.Children as the box class that layout is expected to hold.
' A typed For Each throws as soon as it meets a child of another class, so every child must match
' the layout. Such failures are caught and logged, not raised, and boxes already visited keep
' their changes. The Auto layout is refreshed either through ModiMain or through each AutoBox's 行
' member followed by SetTxt(False).
Imports System.Diagnostics
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Resources
Imports Newtonsoft.Json
Imports CyvoTo


Partial Public Class MainPanel
    Inherits UserControl

    ''' <summary>
    ''' Only PinYin and Drag boxes receive this brush, as BColor. Whatever the layout, 矢量区 then
    ''' takes 底格透明 and the brush and is redrawn.
    ''' </summary>
    Public Property DgColor As Media.Brush
        Get
            Return _DgColor
        End Get
        Set(ByVal value As Media.Brush)
            ' The field is stored before the Try, so the getter returns the new brush even if
            ' pushing it to the boxes fails.
            _DgColor = value
            ' 矢量区 is updated inside the same Try after the Select, so a child that fails the cast
            ' also skips the 矢量区 redraw.
            Try
                Select Case Ptype
                    Case "Baxing"
                    Case "PinYin"
                        For Each p As RalnoLio.PYBox In MainBox.Children
                            p.BColor = value
                        Next
                    Case "HanYin"
                    Case "Drag"
                        For Each p As RalnoLio.DragBox In MainBox.Children
                            p.BColor = value
                        Next
                    Case "Rows"
                    Case "Wrap"
                    Case "SW"
                        For Each p As RalnoLio.SWBox In MainBox.Children
                        Next
                    Case "Div"
                End Select
                矢量区.透明度 = 底格透明
                矢量区.笔刷 = value
                矢量区.重绘()
            Catch ex As Exception
                ' This setter logs through Tlog with the Tlog.类名 prefix, while the routines below
                ' use Trace.
                Tlog.WriteLine(Tlog.类名 & ex.ToString)
            End Try
        End Set
    End Property

    ''' <summary>
    ''' Bcolor, Gcolor and Lcolor only store the brush in their backing fields; no box or drawing is
    ''' updated when they change.
    ''' </summary>
    Public Property Bcolor As SolidColorBrush
        Get
            Return _Bcolor
        End Get
        Set(ByVal value As SolidColorBrush)
            _Bcolor = value
        End Set
    End Property

    Public Property Gcolor As SolidColorBrush
        Get
            Return _Gcolor
        End Get
        Set(ByVal value As SolidColorBrush)
            _Gcolor = value
        End Set
    End Property

    Public Sub SetB()

    End Sub

    Public Property Lcolor As SolidColorBrush
        Get
            Return _Lcolor
        End Get
        Set(ByVal value As SolidColorBrush)
            _Lcolor = value
        End Set
    End Property

    ''' <summary>
    ''' Works like DgColor but sets each box's Tcolor, and it has no 矢量区 step, so nothing is redrawn
    ''' here.
    ''' </summary>
    Public Property TColor As Media.Brush
        Get
            Return _TColor
        End Get
        Set(ByVal value As Media.Brush)
            _TColor = value
            Try
                Select Case Ptype
                    Case "Baxing"
                    Case "PinYin"
                        For Each p As RalnoLio.PYBox In MainBox.Children
                            p.Tcolor = value
                        Next
                    Case "HanYin"
                    Case "Drag"
                        For Each p As RalnoLio.DragBox In MainBox.Children
                            p.Tcolor = value
                        Next
                    Case "Rows"
                    Case "Wrap"
                    Case "SW"
                        For Each p As RalnoLio.SWBox In MainBox.Children
                        Next
                End Select
            Catch ex As Exception
                Tlog.WriteLine(Tlog.类名 & ex.ToString)
            End Try
        End Set
    End Property

#Region "修改多个属性"
    ''' <summary>
    ''' The Drag layout gets the new grid style, the Auto page is redrawn in place. Other layouts
    ''' are left unchanged.
    ''' </summary>
    Public Sub ModiDige(Optional 强刷 As Boolean = False)
        Try
            Dim pp = Ptype
            ' After ModiMain the Drag test is false, so an Auto page gets nothing beyond the
            ' redraw.
            If pp = "Auto" Then ModiMain()
            If pp = "Drag" Then
                For Each p As RalnoLio.DragBox In MainBox.Children
                    ' IIf picks the style string. If 底格 is "线格" and 书写 is "横向书写", each box gets
                    ' "横线". If 底格 is "线格" with any other 书写, it gets "纵线". Any other 底格 value is
                    ' passed through unchanged.
                    p.Dige = IIf(底格 = "线格", IIf(书写 = "横向书写", "横线", "纵线"), 底格)
                Next
            End If
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub

    Public Sub ModiShuxie()
        Try
            Dim pp = Ptype
            ' Div boxes do not take a writing direction; the Auto page is redrawn in place.
            If pp = "Div" Then Return
            ' The colon puts Return on the same If, so only Auto returns here.
            If pp = "Auto" Then ModiMain() : Return
            If pp = "Drag" Then
                For Each p As RalnoLio.DragBox In MainBox.Children
                    p.Shuxie = 书写
                Next
                Return
            End If
            If pp = "Baxing" Then
                ' Baxing boxes change only when Sty is "BhDan". With 书写 "横向书写" every FixBox gets
                ' Bai = True. Any other direction sets Bai = False. Other Sty values leave the
                ' boxes as they are.
                If Sty = "BhDan" Then
                    If 书写 = "横向书写" Then
                        For Each p As RalnoLio.FixBox In MainBox.Children
                            p.Bai = True
                        Next
                        Return
                    End If
                    For Each p As RalnoLio.FixBox In MainBox.Children
                        p.Bai = False
                    Next
                End If
            End If
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub



    ''' <summary>
    ''' This pushes the typeface to the active layout's boxes; the Auto page is redrawn in place.
    ''' Rows and Baxing return without changing anything.
    ''' </summary>
    Public Sub ModiShiti()
        Try

            Dim pp = Ptype
            If pp = "Auto" Then ModiMain() : Return
            If pp = "Drag" Then
                For Each p As RalnoLio.DragBox In MainBox.Children
                    p.Shiti = 字样
                Next
                Return
            End If
            If pp = "HanYin" Then
                ' HanYin is the only layout here that also passes 元素, set on each box's L before
                ' 字样.
                For Each p As RalnoLio.HYBox In MainBox.Children
                    p.L.元素 = 元素
                    p.L.字样 = 字样
                Next
                Return
            End If
            If pp = "Rows" Then
                Return
            End If
            If pp = "Wrap" Then
                For Each p As RalnoLio.WrapBox In MainBox.Children
                Next
                Return
            End If
            If pp = "Baxing" Then
                Return
            End If
            If pp = "SW" Then
                For Each p As RalnoLio.SWBox In MainBox.Children
                Next
                Return
            End If
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub
#End Region
    ''' <summary>
    ''' Only the Auto layout reacts. Each AutoBox's 行 takes the card through 解析入音画, and
    ''' SetTxt(False) then refreshes the box. Any other Ptype does nothing.
    ''' </summary>
    Public Sub 新解析(字 As Card)
        Try
            Dim pp = Ptype
            If pp = "Auto" Then
                For Each p As RalnoLio.AutoBox In MainBox.Children
                    p.行.解析入音画(字)
                    p.SetTxt(False)
                Next
            End If
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Same path as 新解析, but the card goes through 笔势入音画.
    ''' </summary>
    Public Sub 新笔势(字 As Card)
        Try
            Dim pp = Ptype
            If pp = "Auto" Then
                For Each p As RalnoLio.AutoBox In MainBox.Children
                    p.行.笔势入音画(字)
                    p.SetTxt(False)
                Next
            End If
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Auto and Rows boxes receive 位置. Auto boxes first get 内容 on their 行 and then run their own
    ''' 新赋值(位置). PinYin and HanYin boxes get the whole 内容 as Con, ignoring 位置. Baxing and Drag are
    ''' not touched.
    ''' </summary>
    Public Sub 新赋值(位置 As Integer)
        Try
            Dim pp = Ptype
            Select Case pp
                Case "Auto"
                    For Each p As RalnoLio.AutoBox In MainBox.Children
                        p.行.内容 = 内容
                        p.新赋值(位置)
                    Next
                Case "Baxing"
                Case "PinYin"
                    For Each p As RalnoLio.PYBox In MainBox.Children
                        p.Con = 内容
                    Next
                Case "HanYin"
                    For Each p As RalnoLio.HYBox In MainBox.Children
                        p.Con = 内容
                    Next
                Case "Rows"
                    ' Rows boxes get only 位置; their content is not reassigned in this routine.
                    For Each p As RalnoLio.RowsBox In MainBox.Children
                        p.新赋值(位置)
                    Next
                Case "Drag"
                Case "SW"
                    For Each p As RalnoLio.SWBox In MainBox.Children

                    Next

                Case "Wrap"
                    For Each p As RalnoLio.WrapBox In MainBox.Children

                    Next
            End Select
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Differs from 新赋值 in two ways. Auto boxes are refreshed with SetTxt(False) instead of a
    ''' position-based update. Baxing boxes run 设置全部, while Rows boxes are left alone.
    ''' </summary>
    Public Sub SetCon()
        Try
            Dim pp = Ptype
            Select Case pp
                Case "Auto"
                    For Each p As RalnoLio.AutoBox In MainBox.Children
                        p.行.内容 = 内容
                        p.SetTxt(False)
                    Next
                Case "Baxing"
                    ' FixBox is given no 内容 here; 设置全部 is called on each box with no arguments.
                    For Each p As RalnoLio.FixBox In MainBox.Children
                        p.设置全部()
                    Next
                Case "PinYin"
                    For Each p As RalnoLio.PYBox In MainBox.Children
                        p.Con = 内容
                    Next
                Case "HanYin"
                    For Each p As RalnoLio.HYBox In MainBox.Children
                        p.Con = 内容
                    Next
                Case "Rows"
                Case "Drag"
                Case "SW"
                    For Each p As RalnoLio.SWBox In MainBox.Children

                    Next

                Case "Wrap"
                    For Each p As RalnoLio.WrapBox In MainBox.Children

                    Next
            End Select
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub

End Class
