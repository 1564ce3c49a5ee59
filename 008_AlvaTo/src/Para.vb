''' <summary>
''' Shared application settings: executable names, the settings file next to the executable, version
''' values, and a server address decrypted from a hex string by MyDes at type initialization.
''' </summary>
Public Class Para
    Public Shared Upexe As String = "update.exe"
    Public Shared SoftMain As String = "易字帖.exe"
    Public Shared Server As String = New CyvoTo.MyDes().decrypt("208b9cb93a04a3acff459787f20c171aefc697daa0c66a2a4a0602ab9fb7047cf9f8c4c36042aa3fbf53e71a7fb0ee68", CyvoTo.MyDes.编码类型.十六进制)
    Public Shared StarPath As String = ""
    Public Shared IniPath As String = AppDomain.CurrentDomain.BaseDirectory & "Setting.ini"
    Public Shared MyVer As Integer = 19120801
    Public Shared PubVer As String = "V1.9.12.0800"
End Class
