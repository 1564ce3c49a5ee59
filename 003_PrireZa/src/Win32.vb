' A non-instantiable holder for a sequential POINT matching the native two-integer layout, and for
' user32 imports of ClientToScreen and MoveWindow.
Imports System.Runtime.InteropServices
Public Class Win32

    Private Sub New()

    End Sub

    <StructLayout(LayoutKind.Sequential)> _
    Public Structure POINT

        Public X As Integer
        Public Y As Integer

        Public Sub New(ByVal x As Integer, ByVal y As Integer)
            Me.X = x
            Me.Y = y
        End Sub

        Public Sub New(ByVal pt As POINT)
            X = Convert.ToInt32(pt.X)
            Y = Convert.ToInt32(pt.Y)
        End Sub

    End Structure
    <DllImport("user32.dll", EntryPoint:="ClientToScreen")> _
    Friend Shared Function ClientToScreen(ByVal hWnd As IntPtr, ByRef lpPoint As POINT) As Boolean
    End Function

    '只有这个函数可用于移动窗体，因为它可以强制窗体重绘。
    <DllImport("user32.dll", EntryPoint:="MoveWindow")> _
    Friend Shared Function MoveWindow(ByVal hWnd As IntPtr, ByVal X As Integer, ByVal Y As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal bRepaint As Boolean) As Boolean
    End Function
End Class
