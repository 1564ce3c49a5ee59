Imports System.Runtime.InteropServices


Namespace CyvoTo
Public Class Win32

    ''' <summary>
    ''' The constructor is private, so the class is used only through its Shared members.
    ''' </summary>
    Private Sub New()
    End Sub

#Region "DllImports declarations"


    ''' <summary>
    ''' Converts lpPoint from window client coordinates to screen coordinates in place, which is why
    ''' it is passed ByRef.
    ''' </summary>
    <DllImport("user32.dll")> _
    Friend Shared Function ClientToScreen(ByVal hWnd As IntPtr, ByRef lpPoint As POINT) As Boolean
    End Function


    ''' <summary>
    ''' Sets the window position and size in one call; bRepaint asks for a redraw.
    ''' </summary>
    <DllImport("user32.dll")> _
    Friend Shared Function MoveWindow(ByVal hWnd As IntPtr, ByVal X As Integer, ByVal Y As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal bRepaint As Boolean) As Boolean
    End Function

#End Region


    ''' <summary>
    ''' Sequential layout of two Integers matches the native POINT, so the structure can be passed
    ''' to ClientToScreen.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
    Public Structure POINT
        Public X As Integer
        Public Y As Integer

        Public Sub New(ByVal x As Integer, ByVal y As Integer)
            Me.X = x
            Me.Y = y
        End Sub

        Public Sub New(ByVal pt As POINT)
            X = pt.X
            Y = pt.Y
        End Sub
    End Structure
End Class
End Namespace
