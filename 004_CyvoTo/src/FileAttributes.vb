Imports System.Drawing
Imports System.Runtime.InteropServices
Namespace CyvoTo
Public Class FileAttributes
    'icon size options
    Private Const shgfi_smallicon As Integer = &H1
    Private Const shgfi_largeicon As Integer = &H0
    'get icon
    Private Const shgfi_icon As Integer = &H100
    Private Const shgfi_usefileattributes As Integer = &H10
    Private Const SHGFI_PIDL = &H8                   '  pszPath is a pidl  
    Private Const SHGFI_SYSICONINDEX = &H4000

    ''' <summary>
    ''' Declared Ansi, so the path and the structure's strings are marshalled as ANSI text; the
    ''' structure's marshalled size is passed as cbsfi.
    ''' </summary>
    Private Declare Ansi Function SHGetFileInfo Lib "shell32" (ByVal pszPath As String,
                                             ByVal dwFileAttributes As Integer,
                                             ByRef sfi As shfileinfo,
                                             ByVal cbsfi As Integer,
                                             ByVal uFlags As Integer
                                            ) As Integer

    Private Declare Function DestroyIcon Lib "user32" (ByVal hIcon As IntPtr) As Boolean

    ''' <summary>
    ''' Field order and the 260 and 80 character buffers follow the shell's file-info structure that
    ''' SHGetFileInfo fills in.
    ''' </summary>
    Private Structure shfileinfo
        Dim hicon As IntPtr
        Dim iicon As Integer
        Dim dwattributes As Integer
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)>
        Dim szdisplayname As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=80)>
        Dim sztypename As String
    End Structure
    Public Function getIcon(path As String) As Icon
        Dim shinfo As New shfileinfo
        ' Only the icon flag is passed, so the large size (flag 0) is used and the path is looked
        ' up on disk rather than by attributes alone.
        SHGetFileInfo(path, 0, shinfo, Marshal.SizeOf(shinfo), shgfi_icon)
        ' Icon.FromHandle does not own the handle, so a clone is taken before DestroyIcon frees
        ' it.
        Dim ic As Icon = CType(Icon.FromHandle(shinfo.hicon).Clone(), Icon)
        DestroyIcon(shinfo.hicon)
        Return ic
    End Function
End Class
End Namespace
