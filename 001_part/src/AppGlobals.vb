' Holds process-wide shared state: default page size, font and image lists, paths, version
' strings, a client identifier, user and footer objects, and fixed size pairs for A4 and A3
' layouts. Every field is public and set once, when the module is first used, with initializers
' running in declaration order. PrintWindow reads PageCount each time it is activated to build its
' page list.
Imports System.Printing
Imports System.Windows
Imports RalnoLio
Module AppGlobals
  Public DefaultA4Size As PageMediaSize = CyvoTo.打印纸.默认A4()
  Public IsEveing As Boolean = False
  Public CheckF As String = New CyvoTo.MyDes().decrypt("")
  Public FontMdb As String = "Font.Fenmetra"
  ''' <summary>
  ''' Both font lists start empty; nothing in this module fills them.
  ''' </summary>
  Public FontLib As New List(Of Ziti)
  Public FontLibTmp As New List(Of Ziti)
  Public NewP As New Page
  Public IniPath As String = AppDomain.CurrentDomain.BaseDirectory & "\Setting.ini"
  Public ImgList As New List(Of BitMapLi)
  Public BitmapList As New List(Of Drawing.Bitmap)
  Public Server As String = New CyvoTo.MyDes().decrypt("")
  Public SoftMain = "易字帖.exe"
  Public Upexe = "update.exe"
  Public Version As Int32 = 18061401
  Public PubVer As String = "V1.1.0.6"
  ''' <summary>
  ''' Computed once at startup and reused for the rest of the run.
  ''' </summary>
  Public ClientId As String = New CyvoTo.id().GetId()
  ''' <summary>
  ''' PrintWindow offers pages 1 through this value, so zero or a negative value leaves only its
  ''' "all" entry.
  ''' </summary>
  Public PageCount As Int32 = 1
  Public CheckStr As String = ""
  Public MyCheck As String = "SoftSup.dll"
  ''' <summary>
  ''' A pipe-separated list whose last item is the running app domain's friendly name.
  ''' </summary>
  Public MyElite As String = "CyvoTo.dll|RalnoLio.dll|FenmetraControls.dll|" & AppDomain.CurrentDomain.FriendlyName
  Public StarPath = ""
  Public uInfo As New CyvoTo.User
  Public MyFooter As New CyvoTo.Footers
  ''' <summary>
  ''' 横Z版心
  ''' </summary>
  ''' <remarks></remarks>
  Public ReadOnly A4ZyGridSize As New System.Windows.Size(11, 16)
  ''' <summary>
  ''' Each layout has a Grid, X and Y pair; only the Zm layouts use one pair for all three.
  ''' </summary>
  Public ReadOnly A4ZyXSize As New System.Windows.Size(12, 16)
  Public ReadOnly A4ZyYSize As New System.Windows.Size(11, 18)

  Public ReadOnly A4ZrGridSize As New System.Windows.Size(7, 11)
  Public ReadOnly A4ZrXSize As New System.Windows.Size(9, 11)
  Public ReadOnly A4ZrYSize As New System.Windows.Size(7, 14)

  Public ReadOnly A4ZmGridSize As New System.Windows.Size(3, 4)
  Public ReadOnly A4ZmXSize As New System.Windows.Size(3, 4)
  Public ReadOnly A4ZmYSize As New System.Windows.Size(3, 4)

  Public ReadOnly A3ZyGridSize As New System.Windows.Size(17, 24)
  Public ReadOnly A3ZyXSize As New System.Windows.Size(18, 24)
  Public ReadOnly A3ZyYSize As New System.Windows.Size(17, 26)

  Public ReadOnly A3ZrGridSize As New System.Windows.Size(11, 16)
  Public ReadOnly A3ZrXSize As New System.Windows.Size(14, 16)
  Public ReadOnly A3ZrYSize As New System.Windows.Size(12, 20)

  Public ReadOnly A3ZmGridSize As New System.Windows.Size(4, 6)
  Public ReadOnly A3ZmXSize As New System.Windows.Size(4, 6)
  Public ReadOnly A3ZmYSize As New System.Windows.Size(4, 6)
End Module
