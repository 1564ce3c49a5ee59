' Static layout helpers for WPF user controls: docking a rectangle inside a parent size from lock
' flags and margins, deriving margins from a control's position, encoding lock flags as text,
' hiding a drag box outside a region, and finding a typed visual ancestor. 边界值 depends on 父容器 to
' get the parent size.
Imports System.Windows
Imports System.Windows.Controls

Public Class 属性

    '强制停靠到新值
    Public Shared Function 停靠新值(父尺寸 As Size, 尺寸 As Size, 边界 As 基件.锁定边界, Optional 增值 As Integer = -10, Optional 提示 As String = "") As Rect
        停靠新值 = New Rect
        ' Left and right both locked stretches the width to parent width minus both margins plus
        ' 增值, e.g. parent 800, margins 10 and 20, 增值 -10 gives X 10 and width 760; right alone
        ' places the box from the right edge; otherwise it keeps its width at the left margin.
        If 边界.左 Then
            If 边界.右 Then
                停靠新值.X = 边界.值.Left
                停靠新值.Width = 父尺寸.Width - 边界.值.Left - 边界.值.Right + 增值
            Else
                停靠新值.X = 边界.值.Left
                停靠新值.Width = 尺寸.Width
            End If
        Else
            If 边界.右 Then
                停靠新值.Width = 尺寸.Width
                停靠新值.X = 父尺寸.Width - 尺寸.Width - 边界.值.Right + 增值
            Else
                停靠新值.X = 边界.值.Left
                停靠新值.Width = 尺寸.Width
            End If
        End If

        ' Same rules vertically, using the top and bottom margins.
        If 边界.上 Then
            If 边界.下 Then
                停靠新值.Y = 边界.值.Top
                停靠新值.Height = 父尺寸.Height - 边界.值.Top - 边界.值.Bottom + 增值
            Else
                停靠新值.Y = 边界.值.Top
                停靠新值.Height = 尺寸.Height
            End If
        Else
            If 边界.下 Then
                停靠新值.Height = 尺寸.Height
                停靠新值.Y = 父尺寸.Height - 边界.值.Bottom - 尺寸.Height + 增值
            Else
                停靠新值.Y = 边界.值.Top
                停靠新值.Height = 尺寸.Height
            End If
        End If
        停靠新值 = New Rect(CInt(停靠新值.Left), CInt(停靠新值.Top), CInt(停靠新值.Width), CInt(停靠新值.Height))
    End Function

    '获取控件上下左右边界值
    Public Shared Function 边界值(控件 As UserControl, 坐标 As Point, 尺寸 As Size, Optional 公差 As Integer = 10, Optional 提示 As String = "") As Thickness
        边界值 = New Thickness(0) '设置为0,才能设置Margin
        Try
            ' With no UserControl ancestor paurent is Nothing, and the Right line throws after
            ' Left and Top are set, leaving Right and Bottom at 0.
            Dim paurent = 父容器(Of UserControl)(控件)
            边界值.Left = CInt(坐标.X) '左边距
            边界值.Top = CInt(坐标.Y) '顶边距
            边界值.Right = CInt(paurent.Width - 尺寸.Width - 坐标.X - 公差) '右边距
            边界值.Bottom = CInt(paurent.Height - 尺寸.Height - 坐标.Y - 公差) '确认下边距
        Catch ex As Exception

        End Try
    End Function

    '边界转换
    Public Shared Function 边界转换(B As 基件.锁定边界) As String
        Dim r As New List(Of Integer)
        r.Add(-1)
        r.Add(-1)
        r.Add(-2)
        r.Add(-3)
        ' Each slot holds its own index when its flag is set and -1 otherwise, so left and bottom
        ' locked gives "0,-1,-1,3".
        r(0) = IIf(B.左, 0, -1)
        r(1) = IIf(B.上, 1, -1)
        r(2) = IIf(B.右, 2, -1)
        r(3) = IIf(B.下, 3, -1)
        Return r(0) & "," & r(1) & "," & r(2) & "," & r(3)
    End Function

    '在控件为拖动条范围内，实现隐藏
    Public Shared Function 强制隐藏拖动框(显示 As Visibility, 坐标 As Point, 尺寸 As Size) As Visibility
        ' Collapsed when the point lies more than 20 left of or above the origin or beyond the
        ' size; otherwise 显示 passes through.
        If (坐标.X < -20 Or 坐标.Y < -20 Or 坐标.X > 尺寸.Width Or 坐标.Y > 尺寸.Height) Then
            Return Visibility.Collapsed
        Else
            Return 显示
        End If
    End Function

    '通用类,获取已加载的父容器,使用时,尽量用这个新方法
    Public Shared Function 父容器(Of T As FrameworkElement)(obj As DependencyObject) As T
        ' The search starts at the parent, so obj itself is never returned.
        Dim container As DependencyObject = Media.VisualTreeHelper.GetParent(obj)
        While container IsNot Nothing
            If TypeOf container Is T Then
                Return CType(container, T)
            End If
            container = Media.VisualTreeHelper.GetParent(container)
        End While
        Return Nothing
    End Function

End Class
