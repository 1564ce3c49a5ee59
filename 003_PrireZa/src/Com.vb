' Holds process-wide shared state as module fields: file names and paths, the font lists Cfg
' fills, image lists, version and identity strings, the page count Print reads, the current user
' and footer, and fixed size pairs for A4 and A3 paper. The fields are initialized in declaration
' order on first use of the module. Some initializers decrypt strings or call into other
' libraries, so a failure there surfaces on the first access to any member of Com.
Imports CyvoTo

Module Com

    ''' <summary>
    ''' Default A4 media size; NewPage sizes itself from its Width and Height values.
    ''' </summary>
    Public IS0A4 As System.Printing.PageMediaSize = 打印纸.默认A4()
#Region "Public"
    Public IsEveing As Boolean = False
    ''' <summary>
    ''' Decrypted once at initialization; Cfg joins it to the base directory and hashes that file to
    ''' build the font key.
    ''' </summary>
    Public CheckF As String = New MyDes().decrypt("VpLfPZx6vgJtmlUm+K4XHQ28s7IXvsWZ")
    ''' <summary>
    ''' File name only; Cfg prefixes the application base directory and a backslash.
    ''' </summary>
    Public FontMdb As String = "Font.Fenmetra"
    Public FontLib As New List(Of RalnoLio.Ziti)
    ''' <summary>
    ''' Target of Cfg's font load, replaced as a whole when deserialization succeeds.
    ''' </summary>
    Public FontLibTmp As New List(Of RalnoLio.Ziti)
    Public NewP As New RalnoLio.Page
    '根目录下的INI文件
    Public IniPath As String = AppDomain.CurrentDomain.BaseDirectory & "\Setting.ini"
    Public ImgList As New List(Of BitMapLi)
    Public BtmLi As New List(Of System.Drawing.Bitmap)
    Public Server As String = New MyDes().decrypt("")
    Public SoftMain As Object = "易字帖.exe"
    Public Upexe As Object = "update.exe"
    Public MyVer As Integer = 18070401
    Public PubVer As String = "V1.1.1.0"
    Public Cid As String = New id().GetId() '标识符
    ''' <summary>
    ''' Page count behind the Print window's page picker, which lists pages 1 through Pnum after an
    ''' all-pages entry with ID 0.
    ''' </summary>
    Public Pnum As Integer = 1
    Public CheckStr As String = ""
    Public MyCheck As String = "SoftSup.dll"
    ''' <summary>
    ''' Pipe-separated names, the last being this application domain's friendly name.
    ''' </summary>
    Public MyElite As String = "CyvoTo.dll|RalnoLio.dll|FenmetraControls.dll|" & AppDomain.CurrentDomain.FriendlyName
    Public StarPath = ""
    Public uInfo As New CyvoTo.User
    ' The footer the 注脚 window (008's sign) edits, so Sig_ReFoot pushes what was typed.
    Public MyFooter As CyvoTo.Footers = AlvaTo.Comm.MyFooter
#End Region
#Region "常用纸张"
    ''' <summary>
    ''' 大格182*256 中格138*186
    ''' </summary>
    Public ReadOnly A4ZY_G As System.Windows.Size = New Windows.Size(11, 16)
    Public ReadOnly A4ZY_X As System.Windows.Size = New Windows.Size(12, 16)
    Public ReadOnly A4ZY_Y As System.Windows.Size = New Windows.Size(11, 18)
    Public ReadOnly A4ZR_G As System.Windows.Size = New Windows.Size(7, 11)
    Public ReadOnly A4ZR_X As System.Windows.Size = New Windows.Size(9, 11)
    Public ReadOnly A4ZR_Y As System.Windows.Size = New Windows.Size(7, 14)
    Public ReadOnly A4ZM_G As System.Windows.Size = New Windows.Size(3, 4)
    Public ReadOnly A4ZM_X As System.Windows.Size = New Windows.Size(3, 4)
    Public ReadOnly A4ZM_Y As System.Windows.Size = New Windows.Size(3, 4)
    Public ReadOnly A3ZY_G As System.Windows.Size = New Windows.Size(17, 24)
    Public ReadOnly A3ZY_X As System.Windows.Size = New Windows.Size(18, 24)
    Public ReadOnly A3ZY_Y As System.Windows.Size = New Windows.Size(17, 26)
    Public ReadOnly A3ZR_G As System.Windows.Size = New Windows.Size(11, 16)
    Public ReadOnly A3ZR_X As System.Windows.Size = New Windows.Size(14, 16)
    Public ReadOnly A3ZR_Y As System.Windows.Size = New Windows.Size(12, 20)
    Public ReadOnly A3ZM_G As System.Windows.Size = New Windows.Size(4, 6)
    Public ReadOnly A3ZM_X As System.Windows.Size = New Windows.Size(4, 6)
    Public ReadOnly A3ZM_Y As System.Windows.Size = New Windows.Size(4, 6)
#End Region
End Module
