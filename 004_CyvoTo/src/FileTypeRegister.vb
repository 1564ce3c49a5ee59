Imports Microsoft.Win32

Namespace CyvoTo
    ''' <summary>
    ''' Associates a file extension with the program for the current user
    ''' (HKEY_CURRENT_USER\Software\Classes).
    ''' </summary>
    Public Class FileTypeRegister
        Private Const 类根 As String = "Software\Classes\"

        Public Shared Function FileTypeRegistered(extendName As String) As Boolean
            Using k = Registry.CurrentUser.OpenSubKey(类根 & extendName)
                Return k IsNot Nothing
            End Using
        End Function

        ''' <summary>
        ''' Writes extension → "&lt;ext&gt;_file" → description, icon and the open command
        ''' "ExePath" "%1".
        ''' </summary>
        Public Shared Sub RegisterFileType(info As FileTypeRegInfo)
            Dim 类名 As String = info.ExtendName.TrimStart("."c) & "_file"
            Using k = Registry.CurrentUser.CreateSubKey(类根 & info.ExtendName)
                k.SetValue("", 类名)
            End Using
            Using k = Registry.CurrentUser.CreateSubKey(类根 & 类名)
                k.SetValue("", info.Description)
                Using i = k.CreateSubKey("DefaultIcon")
                    i.SetValue("", info.IconPath)
                End Using
                Using c = k.CreateSubKey("shell\open\command")
                    c.SetValue("", """" & info.ExePath & """ ""%1""")
                End Using
            End Using
        End Sub
    End Class
End Namespace
