''' <summary>
''' Holds program-wide shared state: flags, file and assembly names, font and bitmap lists, a footer
''' and logo object, and fixed Size pairs for A4 and A3 layouts. Because Comm is a module, each
''' field is shared and reachable from anywhere in the project without qualification. The
''' initializers run once, the first time the module is accessed, and that is when CheckF is
''' decrypted and Cid is fetched.
''' </summary>
Public Module Comm
    Public IsEveing As Boolean = False
    Public CheckF As String = New CyvoTo.MyDes().decrypt("dc9c5e9d3f2ed82c2d49d02d5c1de619")
    Public FontMdb As String = "Font.Fenmetra"

    ''' <summary>
    ''' FontLib and FontLibTmp are two separate lists of the same element type, so filling one
    ''' leaves the other unchanged.
    ''' </summary>
    Public FontLib As New List(Of RalnoLio.Ziti)
    Public FontLibTmp As New List(Of RalnoLio.Ziti)
    Public BtmLi As New List(Of Drawing.Bitmap)


    Public Cid As String = New CyvoTo.id().GetId

    Public CheckStr As String = ""
    Public MyCheck As String = "SoftSup.dll"
    ''' <summary>
    ''' Holds several assembly names in one pipe-separated string, ending with the running
    ''' executable's own name taken from the application domain.
    ''' </summary>
    Public MyElite As String = "CyvoTo.dll|RalnoLio.dll|FenmetraControls.dll|" & AppDomain.CurrentDomain.FriendlyName
    Public WareRoom As String = AppDomain.CurrentDomain.BaseDirectory & "WareRoom"


    Public MyFooter As New CyvoTo.Footers
    Public MyLogo As New RalnoLio.Elogo

    ''' <summary>
    ''' Within each group, the _G, _X and _Y variants hold equal values; in each tier the A3 size is
    ''' larger than the A4 size, for example 17x24 against 11x16.
    ''' </summary>
    Public ReadOnly A4ZY_G As Drawing.Size = New Drawing.Size(11, 16)
    Public ReadOnly A4ZY_X As Drawing.Size = New Drawing.Size(11, 16)
    Public ReadOnly A4ZY_Y As Drawing.Size = New Drawing.Size(11, 16)

    Public ReadOnly A4ZR_G As Drawing.Size = New Drawing.Size(7, 11)
    Public ReadOnly A4ZR_X As Drawing.Size = New Drawing.Size(7, 11)
    Public ReadOnly A4ZR_Y As Drawing.Size = New Drawing.Size(7, 11)

    Public ReadOnly A4ZM_G As Drawing.Size = New Drawing.Size(3, 4)
    Public ReadOnly A4ZM_X As Drawing.Size = New Drawing.Size(3, 4)
    Public ReadOnly A4ZM_Y As Drawing.Size = New Drawing.Size(3, 4)

    Public ReadOnly A3ZY_G As Drawing.Size = New Drawing.Size(17, 24)
    Public ReadOnly A3ZY_X As Drawing.Size = New Drawing.Size(17, 24)
    Public ReadOnly A3ZY_Y As Drawing.Size = New Drawing.Size(17, 24)

    Public ReadOnly A3ZR_G As Drawing.Size = New Drawing.Size(11, 16)
    Public ReadOnly A3ZR_X As Drawing.Size = New Drawing.Size(11, 16)
    Public ReadOnly A3ZR_Y As Drawing.Size = New Drawing.Size(11, 16)

    Public ReadOnly A3ZM_G As Drawing.Size = New Drawing.Size(4, 6)
    Public ReadOnly A3ZM_X As Drawing.Size = New Drawing.Size(4, 6)
    Public ReadOnly A3ZM_Y As Drawing.Size = New Drawing.Size(4, 6)

End Module
