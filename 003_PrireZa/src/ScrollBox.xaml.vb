' Hosts page panels (MainPanel) inside CtrlBox, pushes layout, font, content and style settings
' into them, and drives printing and PNG saving. Callers set a property first and then call the
' matching Modi* method, which copies that value to every child panel and asks the panel to
' redraw. GetXy derives the grid size from page, orientation, tool, grid type and writing
' direction, using sizes stored on Com. The XYNUM setter writes into the shared Com.NewP. Print
' and save share a permission gate on Com.uInfo, regenerate pages through ModiConPrint, and then
' collect bitmaps in Com.BtmLi or write files. A background thread polls the shared Com.IsEveing
' flag to raise ShowLoading or HideLoading, and several handlers here set that flag together with
' ShowMsg.
Imports System.Printing
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Markup
Imports System.Windows.Media
Imports System.Windows.Media.Animation
Imports Template
Imports RalnoLio
Imports CyvoTo

Public Class ScrollBox
    ''' <summary>
    ''' Prefix for the name each child panel is registered under. With i = 3 the name is "P3".
    ''' </summary>
    Dim ChildrenType As String = "P"
    Dim Chli As New List(Of Hanzi)
    ''' <summary>
    ''' Message sent with the ShowLoading and HideLoading events by the polling thread. It is set by
    ''' the panel ReAction and ReEve handlers and by the DoEvents handler.
    ''' </summary>
    Dim ShowMsg As String = ""
#Region "事件"
    Dim _pCount As Integer = 0
    ''' <summary>
    ''' Act values raised here are "ModiOk", "ShowLoading", "HideLoading", "ShowDo" and "ShowWx".
    ''' For the loading actions, msg carries ShowMsg.
    ''' </summary>
    Public Event ReAction(ByVal Act As String, ByVal msg As String)
    Public Event ReVip(ByVal Act As String)
    ''' <summary>
    ''' typ is "Print", "Save" or "Over". str holds progress text, or the exception message when a
    ''' save fails.
    ''' </summary>
    Public Event RePrint(ByVal typ As String, ByVal str As String)

#End Region

#Region "属性"

#Region "Dim字段"
    ''' <summary>
    ''' GetXy only matches the page values "A4" and "A3" and the orientations "纵向" and "横向". Any
    ''' other value falls through to a zero size.
    ''' </summary>
    Dim _Page As String = "A4"
    Dim _Fx As String = "纵向"
    Dim _Style As String = ""
    Dim _Tool As String = "硬笔"
    Dim _Fsize As Double = 50
    Dim _Shuti As String = "楷书"
    ''' <summary>
    ''' Grid columns by rows. Through the XYNUM setter, in Auto mode the product becomes the number
    ''' of cells per page.
    ''' </summary>
    Dim _XYNUM As Size = New Size(3, 3)
    ''' <summary>
    ''' Cell size. GetFont overwrites it for each tool, so it only keeps a value set here until
    ''' GetFont next runs.
    ''' </summary>
    Dim _Csize As Size = New Size(60, 60)
    ''' <summary>
    ''' Stays Nothing until GetFont or the Font setter assigns it. ModiFont and ModiTool pass it to
    ''' the panels as is.
    ''' </summary>
    Dim _Font As FontFamily
    Dim _Dige As String = "回字格"
    Dim _Shuxie As String = "横向书写"
    Dim _Dop As Integer = 100
    Dim _Wop As Integer = 100
    Dim _Ziyang As String = "实心"
    Dim _Content As String
    Dim _Path As List(Of Hanzi)
    Dim _Weiyi As Thickness = New Thickness(0, 0, 0, 0)
    Dim _LTG As Point = New Point(0, 0)
    Dim _Bli As List(Of RalnoLio.Bgpic) = New List(Of RalnoLio.Bgpic)
    Dim TimerOut As Integer = 1000
    Dim _Ptyp As String
    ''' <summary>
    ''' Timestamp used as the folder name (whole-document save) or the file name (single-page save)
    ''' for saved images. SavePanel renews it on every run.
    ''' </summary>
    Dim NowPath As String = Format(Now, "yyyyMMddHHmmss")
    ''' <summary>
    ''' SaveAll and SaveAct are read by btn_RePnum. SaveAct is true only while SavePanel is running,
    ''' and SaveAll marks a whole-document save.
    ''' </summary>
    Dim SaveAll As Boolean = False
    Dim SaveAct As Boolean = False
#End Region

    ''' <summary>
    ''' Setting Page or Fx alone does not change any panel. ModiPageSize must run afterwards.
    ''' </summary>
    Public Property Page() As String
        Get
            Return _Page
        End Get
        Set(ByVal value As String)
            _Page = value

        End Set
    End Property
    Public Property Fx() As String
        Get
            Return _Fx
        End Get
        Set(ByVal value As String)
            _Fx = value

        End Set
    End Property

    Public Property Sty() As String
        Get
            Return _Style
        End Get
        Set(ByVal value As String)
            _Style = value
        End Set
    End Property
    ''' <summary>
    ''' Walks page, orientation, tool and grid type. For the line grid "线格", the writing direction
    ''' picks the X or Y stored size, and any other grid type uses the G size. In landscape the
    ''' stored width and height are swapped. A combination with no matching case reaches End
    ''' Function, which in VB returns the default Size of 0 by 0.
    ''' </summary>
    Private Function GetXy() As Size


        Trace.WriteLine("_Page=" & _Page & " " & "_Fx=" & _Fx & " " & "_Tool=" & _Tool & " " & "_Dige=" & _Dige & " " & "_Shuxie=" & _Shuxie)
        ' Example: A4, "横向", "硬笔" and "回字格" miss "线格", so Case Else returns New
        ' Size(A4ZY_G.Height, A4ZY_G.Width), which is the portrait grid turned sideways.
        Select Case _Page
            Case "A4"

                Select Case _Fx
                    Case "纵向"
                        Select Case _Tool
                            Case "硬笔"
                                Select Case _Dige
                                    Case "线格"
                                        Select Case _Shuxie

                                            Case "纵向书写"
                                                Return New Size(Com.A4ZY_Y.Width, Com.A4ZY_Y.Height)

                                            Case "横向书写"
                                                Return New Size(Com.A4ZY_X.Width, Com.A4ZY_X.Height)
                                        End Select
                                    Case Else
                                        Return New Size(Com.A4ZY_G.Width, Com.A4ZY_G.Height)
                                End Select

                            Case "软笔"
                                Select Case _Dige
                                    Case "线格"

                                        Select Case _Shuxie
                                            Case "横向书写"
                                                Return New Size(Com.A4ZR_X.Width, Com.A4ZR_X.Height)

                                            Case "纵向书写"
                                                Return New Size(Com.A4ZR_Y.Width, Com.A4ZR_Y.Height)
                                        End Select
                                    Case Else
                                        Return New Size(Com.A4ZR_G.Width, Com.A4ZR_G.Height)
                                End Select
                            Case "毛笔"
                                Select Case _Dige
                                    Case "线格"
                                        Select Case _Shuxie

                                            Case "横向书写"
                                                Return New Size(Com.A4ZM_X.Width, Com.A4ZM_X.Height)

                                            Case "纵向书写"
                                                Return New Size(Com.A4ZM_Y.Width, Com.A4ZM_Y.Height)
                                        End Select
                                    Case Else
                                        Return New Size(Com.A4ZM_G.Width, Com.A4ZM_G.Height)
                                End Select
                        End Select
                    Case "横向"
                        Select Case _Tool
                            Case "硬笔"
                                Select Case _Dige
                                    Case "线格"

                                        Select Case _Shuxie
                                            Case "横向书写"
                                                Return New Size(Com.A4ZY_Y.Height, Com.A4ZY_Y.Width)

                                            Case "纵向书写"
                                                Return New Size(Com.A4ZY_X.Height, Com.A4ZY_X.Width)
                                        End Select
                                    Case Else
                                        Return New Size(Com.A4ZY_G.Height, Com.A4ZY_G.Width)
                                End Select

                            Case "软笔"
                                Select Case _Dige
                                    Case "线格"
                                        Select Case _Shuxie

                                            Case "横向书写"
                                                Return New Size(Com.A4ZR_Y.Height, Com.A4ZR_Y.Width)

                                            Case "纵向书写"
                                                Return New Size(Com.A4ZR_X.Height, Com.A4ZR_X.Width)
                                        End Select
                                    Case Else
                                        Return New Size(Com.A4ZR_G.Height, Com.A4ZR_G.Width)
                                End Select
                            Case "毛笔"
                                Select Case _Dige
                                    Case "线格"

                                        Select Case _Shuxie
                                            Case "横向书写"
                                                Return New Size(Com.A4ZM_X.Height, Com.A4ZM_X.Width)

                                            Case "纵向书写"
                                                Return New Size(Com.A4ZM_Y.Height, Com.A4ZM_Y.Width)
                                        End Select
                                    Case Else
                                        Return New Size(Com.A4ZM_G.Height, Com.A4ZM_G.Width)
                                End Select
                        End Select
                End Select
                ' Reached only when no inner case returned. It leaves the page selection, so the
                ' function ends with the default zero size.
                Exit Select


            ' Same layout as the A4 branch. Some line-grid cases here take the width and the
            ' height from different stored sizes.
            Case "A3"
                Select Case _Fx
                    Case "纵向"
                        Select Case _Tool
                            Case "硬笔"

                                Select Case _Dige
                                    Case "线格"
                                        Select Case _Shuxie
                                            Case "横向书写"
                                                Return New Size(Com.A3ZY_X.Width, Com.A3ZY_G.Height)

                                            Case "纵向书写"
                                                Return New Size(Com.A3ZY_G.Width, Com.A3ZY_Y.Height)
                                        End Select
                                    Case Else
                                        Return New Size(Com.A3ZY_G.Width, Com.A3ZY_G.Height)
                                End Select
                            Case "软笔"

                                Select Case _Dige
                                    Case "线格"
                                        Select Case _Shuxie

                                            Case "横向书写"
                                                Return New Size(Com.A3ZR_X.Width, Com.A3ZR_G.Height)

                                            Case "纵向书写"
                                                Return New Size(Com.A3ZR_G.Width, Com.A3ZR_Y.Height)

                                        End Select
                                    Case Else
                                        Return New Size(Com.A3ZR_G.Width, Com.A3ZR_G.Height)
                                End Select
                            Case "毛笔"

                                Select Case _Dige
                                    Case "线格"
                                        Select Case _Shuxie

                                            Case "横向书写"
                                                Return New Size(Com.A3ZM_X.Width, Com.A3ZM_X.Height)

                                            Case "纵向书写"
                                                Return New Size(Com.A3ZM_Y.Width, Com.A3ZM_Y.Height)
                                        End Select
                                    Case Else
                                        Return New Size(Com.A3ZM_G.Width, Com.A3ZM_G.Height)
                                End Select
                        End Select
                    Case "横向"
                        Select Case _Tool
                            Case "硬笔"

                                Select Case _Dige
                                    Case "线格"
                                        Select Case _Shuxie
                                            Case "横向书写"
                                                Return New Size(Com.A3ZY_Y.Height, Com.A3ZY_G.Width)

                                            Case "纵向书写"
                                                Return New Size(Com.A3ZY_G.Height, Com.A3ZY_X.Width)

                                        End Select
                                    Case Else
                                        Return New Size(Com.A3ZY_G.Height, Com.A3ZY_G.Width)
                                End Select
                            Case "软笔"
                                Select Case _Dige
                                    Case "线格"
                                        Select Case _Shuxie
                                            Case "横向书写"
                                                Return New Size(Com.A3ZR_Y.Height, Com.A3ZR_G.Width)

                                            Case "纵向书写"
                                                Return New Size(Com.A3ZR_G.Height, Com.A3ZR_X.Width)
                                        End Select
                                    Case Else
                                        Return New Size(Com.A3ZR_G.Height, Com.A3ZR_G.Width)
                                End Select
                            Case "毛笔"

                                Select Case _Dige
                                    Case "线格"
                                        Select Case _Shuxie

                                            Case "横向书写"
                                                Return New Size(Com.A3ZM_X.Height, Com.A3ZM_X.Width)

                                            Case "纵向书写"
                                                Return New Size(Com.A3ZM_Y.Height, Com.A3ZM_Y.Width)
                                        End Select
                                    Case Else
                                        Return New Size(Com.A3ZM_G.Height, Com.A3ZM_G.Width)
                                End Select
                        End Select

                End Select
        End Select
    End Function

    Public Property Tool() As String
        Get
            Return _Tool
        End Get
        Set(ByVal value As String)
            _Tool = value

        End Set
    End Property
    Public Property Fsize() As Double
        Get
            Return _Fsize
        End Get
        Set(ByVal value As Double)
            _Fsize = value

        End Set
    End Property
    Public Property Shuti() As String
        Get
            Return _Shuti
        End Get
        Set(ByVal value As String)
            _Shuti = value
        End Set
    End Property
    ''' <summary>
    ''' Besides storing the value, the setter copies it into the shared Com.NewP.XYN. In "Auto" mode
    ''' it also sets Snum to width times height, so a 3 by 3 grid gives Snum = 9. Every "XYNUM =
    ''' GetXy()" in the Modi methods therefore updates Com.NewP as well.
    ''' </summary>
    Public Property XYNUM() As Size
        Get
            Return _XYNUM
        End Get
        Set(ByVal value As Size)
            _XYNUM = value
            Com.NewP.XYN = value
            If Com.NewP.Type = "Auto" Then
                Com.NewP.Snum = Com.NewP.XYN.Width * Com.NewP.XYN.Height
                Trace.WriteLine("NewP.Snum =" & Com.NewP.Snum)
            End If
        End Set
    End Property
    Public Property Csize() As Size
        Get
            Return _Csize
        End Get
        Set(ByVal value As Size)
            _Csize = value

        End Set
    End Property
    Public Property Font() As FontFamily
        Get
            Return _Font
        End Get
        Set(ByVal value As FontFamily)
            _Font = value

        End Set
    End Property
    Public Property Dige() As String
        Get
            Return _Dige
        End Get
        Set(ByVal value As String)
            _Dige = value

        End Set
    End Property
    Public Property Shuxie() As String
        Get
            Return _Shuxie
        End Get
        Set(ByVal value As String)
            _Shuxie = value

        End Set
    End Property
    Public Property Dop() As Integer
        Get
            Return _Dop
        End Get
        Set(ByVal value As Integer)
            _Dop = value

        End Set
    End Property
    Public Property Wop() As Integer
        Get
            Return _Wop
        End Get
        Set(ByVal value As Integer)
            _Wop = value

        End Set
    End Property
    Public Property Ziyang() As String
        Get
            Return _Ziyang
        End Get
        Set(ByVal value As String)
            _Ziyang = value

        End Set
    End Property
    Public Property Content() As String
        Get
            Return _Content
        End Get
        Set(ByVal value As String)
            _Content = value

        End Set
    End Property

    ''' <summary>
    ''' The panels receive this same list through ModiPath.
    ''' </summary>
    Public Property Path() As List(Of Hanzi)
        Get
            Return _Path
        End Get
        Set(ByVal value As List(Of Hanzi))
            _Path = value
        End Set
    End Property
    Public Property Weiyi() As Thickness
        Get
            Return _Weiyi
        End Get
        Set(ByVal value As Thickness)
            _Weiyi = value

        End Set
    End Property
    ''' <summary>
    ''' Replaces every child of CtrlBox with panel o and registers it as ChildrenType &amp; i. It
    ''' also subscribes to four of the panel's events, so the panel's progress and save requests
    ''' reach this control. A DoEvents pass runs first and reports busy state through DoE_ReEv.
    ''' </summary>
    Public Sub AddGp(o As MainPanel, ByVal i As Integer)
        Try
            Dim doE As New DoEvents
            AddHandler doE.ReEv, AddressOf DoE_ReEv
            doE.DoEvents()
            Dim cn As String = ChildrenType & i
            ' UnregisterName throws when no such name is registered, as on the first call. The
            ' empty Catch lets the method continue, and Clear has already run by then.
            Try
                CtrlBox.Children.Clear()
                CtrlBox.UnregisterName(cn)
            Catch ex As Exception
            End Try
            If TryCast(CtrlBox.FindName(cn), MainPanel) Is Nothing Then
                ' Panels count pages from zero, so i = 1 gives Pnum 0.
                o.Pnum = i - 1
                AddHandler o.ReEve, AddressOf o_ReEve
                AddHandler o.RePr, AddressOf o_RePr
                AddHandler o.RePnum, AddressOf btn_RePnum
                AddHandler o.ReAction, AddressOf btn_ReAction
                CtrlBox.Children.Add(o)
                CtrlBox.RegisterName(ChildrenType & i, o)
                o.Footer = Com.MyFooter
            End If
            ' "ModiOk" is raised even when a panel with this name was still found and nothing was
            ' added.
            RaiseEvent ReAction("ModiOk", "")
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Any action reported by a panel sets the busy flag and stores its message. The polling thread
    ''' then shows the loading state with that text.
    ''' </summary>
    Private Sub btn_ReAction(ByVal a, ByVal s)
        Com.IsEveing = True
        ShowMsg = s
    End Sub
    ''' <summary>
    ''' The panel reports its own busy state. The message is a fixed "please wait" text.
    ''' </summary>
    Private Sub o_ReEve(ByVal s As Boolean)
        Com.IsEveing = s
        ShowMsg = "页面生成中，请等待……"
    End Sub
    ''' <summary>
    ''' Copies page and orientation to each panel, then recomputes the grid size before ModiPage
    ''' redraws. The XYNUM assignment also updates Com.NewP. If a child cannot be cast to MainPanel,
    ''' or a panel call throws, the empty Catch ends the loop without notice.
    ''' </summary>
    Public Sub ModiPageSize()
        Try
            For Each m As MainPanel In CtrlBox.Children

                If Not m Is Nothing Then
                    m.Page = Page
                    m.Fx = Fx

                    m.XYnum = GetXy()
                    XYNUM = GetXy()
                    Trace.WriteLine("XYNUM=" & XYNUM.ToString)
                    m.ModiPage()
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Pushes the shared footer object to every panel without asking for a redraw.
    ''' </summary>
    Public Sub ModFoot()
        Try
            For Each m As MainPanel In CtrlBox.Children
                m.Footer = Com.MyFooter
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' GetFont must run first, because it resets _Font, _Fsize and _Csize for the current tool and
    ''' script. Those values then go to each panel and to Com.NewP before ModiAll redraws the panel.
    ''' </summary>
    Public Sub ModiTool()
        Try
            GetFont()
            For Each m As MainPanel In CtrlBox.Children

                If Not m Is Nothing Then
                    m.Tool = Tool

                    m.XYnum = GetXy()
                    XYNUM = GetXy()
                    m.单元尺寸 = Csize
                    m.字号 = Fsize
                    m.字体 = Font
                    Com.NewP.Csize = Csize
                    Com.NewP.Fsize = Fsize
                    m.ModiAll()
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Loads the first font family from the program's Fonts folder, chosen by tool and script, and
    ''' sets the matching cell and font sizes. Hard pen uses a 60 by 55 cell with size 50, or 35 for
    ''' "行书". Soft pen uses 90 by 70 with size 70, and brush uses 240 by 240 with size 200. A script
    ''' with no case keeps the previous font.
    ''' </summary>
    Public Sub GetFont()
        Try
            Select Case Tool
                Case "硬笔"

                    Select Case Shuti
                        Case "楷书"
                            _Font = Fonts.GetFontFamilies(AppDomain.CurrentDomain.BaseDirectory & "Fonts\硬楷.TTF")(0)
                            _Fsize = 50
                        Case "行书"
                            _Font = Fonts.GetFontFamilies(AppDomain.CurrentDomain.BaseDirectory & "Fonts\硬行.TTF")(0)
                            _Fsize = 35
                        Case "行楷书"
                            _Font = Fonts.GetFontFamilies(AppDomain.CurrentDomain.BaseDirectory & "Fonts\硬行楷.TTF")(0)
                            _Fsize = 50
                        Case "隶书"
                            _Font = Fonts.GetFontFamilies(AppDomain.CurrentDomain.BaseDirectory & "Fonts\隶书.TTF")(0)
                            _Fsize = 50
                        Case "瘦金"
                            _Font = Fonts.GetFontFamilies(AppDomain.CurrentDomain.BaseDirectory & "Fonts\瘦金.TTF")(0)
                            _Fsize = 50
                    End Select
                    ' The hard-pen cell size is applied whatever the script is.
                    _Csize = New Size(60, 55)
                Case "软笔"

                    Select Case Shuti
                        Case "楷书"
                            _Font = Fonts.GetFontFamilies(AppDomain.CurrentDomain.BaseDirectory & "Fonts\软楷.TTF")(0)
                        Case "行书"
                            _Font = Fonts.GetFontFamilies(AppDomain.CurrentDomain.BaseDirectory & "Fonts\软行.TTF")(0)
                        Case "行楷书"
                            _Font = Fonts.GetFontFamilies(AppDomain.CurrentDomain.BaseDirectory & "Fonts\软行楷.TTF")(0)
                        Case "隶书"
                            _Font = Fonts.GetFontFamilies(AppDomain.CurrentDomain.BaseDirectory & "Fonts\隶书.TTF")(0)
                        Case "瘦金"
                            _Font = Fonts.GetFontFamilies(AppDomain.CurrentDomain.BaseDirectory & "Fonts\瘦金.TTF")(0)
                    End Select
                    _Csize = New Size(90, 70)
                    _Fsize = 70
                Case "毛笔"

                    Select Case Shuti
                        Case "楷书"
                            _Font = Fonts.GetFontFamilies(AppDomain.CurrentDomain.BaseDirectory & "Fonts\毛楷.TTF")(0)
                        Case "行书"
                            _Font = Fonts.GetFontFamilies(AppDomain.CurrentDomain.BaseDirectory & "Fonts\毛行.TTF")(0)
                        Case "行楷书"
                            _Font = Fonts.GetFontFamilies(AppDomain.CurrentDomain.BaseDirectory & "Fonts\毛行楷.TTF")(0)
                        Case "隶书"
                            _Font = Fonts.GetFontFamilies(AppDomain.CurrentDomain.BaseDirectory & "Fonts\隶书.TTF")(0)
                        Case "瘦金"
                            _Font = Fonts.GetFontFamilies(AppDomain.CurrentDomain.BaseDirectory & "Fonts\瘦金.TTF")(0)
                    End Select
                    _Csize = New Size(240, 240)
                    _Fsize = 200
            End Select
            ' Com.NewP.Font is what PrintPanel and SavePanel check through GetFontName. When
            ' loading throws, this line is skipped and the shared font stays unchanged.
            Com.NewP.Font = _Font
        Catch ex As Exception
            ' Runs when loading the font file fails. The message names the current script.
            MsgBox("当前所需字体文件：" & _Shuti & "损坏或不存在，程序目前无法自动修复，请到官网重新下载软件后覆盖，谢谢合作。")
        End Try
    End Sub
    ''' <summary>
    ''' Changes only font and size. Cell size and grid counts are left as they are.
    ''' </summary>
    Public Sub ModiFont()
        Try
            Doevent()
            For Each m As MainPanel In CtrlBox.Children

                If Not m Is Nothing Then
                    m.字体 = Font
                    m.字号 = Fsize
                    m.ModiFont()
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Pushes the Weiyi offset to each panel and asks it to reposition.
    ''' </summary>
    Public Sub ModiWeiyi()
        Try
            Doevent()
            For Each m As MainPanel In CtrlBox.Children
                If Not m Is Nothing Then
                    m.Weiyi = Weiyi

                    m.ModiWeiyi()
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub
    Public Property LTG() As Point
        Get
            Return _LTG
        End Get
        Set(ByVal value As Point)
            _LTG = value

        End Set
    End Property
    ''' <summary>
    ''' Pushes the LTG grid offset to each panel before ModiLTG.
    ''' </summary>
    Public Sub ModiLTG()
        Try
            Doevent()
            For Each m As MainPanel In CtrlBox.Children
                If Not m Is Nothing Then
                    m.表格偏移 = LTG

                    m.ModiLTG()
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' The grid type changes GetXy's result, so the grid counts and Com.NewP are recomputed
    ''' together with the grid type.
    ''' </summary>
    Public Sub ModiDige()
        Try
            Doevent()
            For Each m As MainPanel In CtrlBox.Children
                If Not m Is Nothing Then
                    m.底格 = Dige
                    m.XYnum = GetXy()
                    XYNUM = GetXy()
                    m.ModiDige()
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' The writing direction only changes GetXy's result for the line grid "线格". For other grid
    ''' types the size stays the same.
    ''' </summary>
    Public Sub ModiShuxie()
        Try
            Doevent()
            For Each m As MainPanel In CtrlBox.Children
                If Not m Is Nothing Then
                    m.书写 = Shuxie
                    m.XYnum = GetXy()
                    XYNUM = GetXy()
                    m.ModiShuxie()
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Ziyang is parsed by name into the 实心字样 enum. A string that is not one of its names throws
    ''' ArgumentException, which is swallowed, and no panel is changed.
    ''' </summary>
    Public Sub ModiZiyang()
        Try
            Doevent()
            For Each m As MainPanel In CtrlBox.Children
                If Not m Is Nothing Then
                    m.字样 = [Enum].Parse(GetType(RalnoLio.模板.实心字样), Ziyang)
                    m.ModiShiti()
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' v is the text opacity. Its default field value is 100.
    ''' </summary>
    Public Sub ModiPageWop(ByVal v As Integer)
        Try
            Doevent()
            For Each m As MainPanel In CtrlBox.Children
                If Not m Is Nothing Then
                    m.文字透明 = v
                    m.ModiObj()
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' The value arrives as a string and is converted with CInt. Non-numeric text throws, and the
    ''' empty Catch swallows it.
    ''' </summary>
    Public Sub ModiPageDop(ByVal v As String)
        Try
            Doevent()
            For Each m As MainPanel In CtrlBox.Children
                If Not m Is Nothing Then
                    m.底格透明 = CInt(v)
                    m.ModiObj()
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the overload, this version runs DoEvents once per panel and calls SetCon rather than
    ''' ModiCon.
    ''' </summary>
    Public Sub ModiCon()
        Try
            For Each m As MainPanel In CtrlBox.Children
                If Not m Is Nothing Then
                    Doevent()
                    m.内容 = Content
                    m.总页数 = Com.Pnum
                    m.SetCon()
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Redraws page p (zero-based) with the current content, page count and cells per page.
    ''' </summary>
    Public Sub ModiCon(ByVal p As Integer)
        Try
            Doevent()
            For Each m As MainPanel In CtrlBox.Children
                If Not m Is Nothing Then
                    ' In VB, Nothing compares equal to "", so both an unset and an empty content
                    ' become a single space before the panels get it.
                    If _Content = "" Then Content = " "
                    m.内容 = Content
                    m.总页数 = Com.Pnum
                    m.sNum = Com.NewP.Snum
                    m.ModiCon(p)

                End If
            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Has no Try block, so panel exceptions reach the caller. Page p defaults to 1.
    ''' </summary>
    Public Sub ModiPath(Optional p As Integer = 1)
        For Each m As MainPanel In CtrlBox.Children
            If Not m Is Nothing Then
                If _Content = "" Then Content = " "
                m.Path = Path
                m.sNum = Com.NewP.Snum
                m.总页数 = Com.Pnum
                m.ModiCon(p)

            End If
        Next
    End Sub
    ''' <summary>
    ''' Used by both print and save to render page p for output. Unlike the other Modi methods, a
    ''' failure shows the full exception text instead of being swallowed.
    ''' </summary>
    Public Sub ModiConPrint(ByVal p As Integer)
        Try
            Doevent()
            For Each m As MainPanel In CtrlBox.Children
                If Not m Is Nothing Then
                    m.内容 = Content
                    m.sNum = Com.NewP.Snum
                    m.ModiConPrint(p)
                End If
            Next
        Catch ex As Exception
            MsgBox("ex.Message.ToString===" & ex.ToString)
        End Try
    End Sub
    Public Property Bli() As List(Of RalnoLio.Bgpic)
        Get
            Return _Bli
        End Get
        Set(ByVal value As List(Of RalnoLio.Bgpic))
            _Bli = value
        End Set
    End Property
    ''' <summary>
    ''' Passes the same background-picture list to each panel. Errors are written to the trace only.
    ''' </summary>
    Public Sub ModiBg()
        Try
            For Each m As MainPanel In CtrlBox.Children
                If Not m Is Nothing Then
                    m.Bli = Bli
                    m.ModiBg()
                End If
            Next
        Catch ex As Exception
            Trace.Write(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Updates only the total page count. No redraw is requested.
    ''' </summary>
    Public Sub ModiPcount(ByVal n As Integer)
        Try
            For Each m As MainPanel In CtrlBox.Children
                If Not m Is Nothing Then
                    m.总页数 = n
                End If
            Next
        Catch ex As Exception
            Trace.Write(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Busy report from the DoEvents helper. Its boolean becomes the shared busy flag.
    ''' </summary>
    Private Sub DoE_ReEv(ByVal b As Boolean)
        ShowMsg = "页面生成中，请等待……"
        Com.IsEveing = b
    End Sub
#End Region
    Private Sub ScrollBox_LayoutUpdated(sender As Object, e As EventArgs) Handles Me.LayoutUpdated

    End Sub


    ''' <summary>
    ''' Holds the single polling thread for this control, so reloading the control does not start a
    ''' second one.
    ''' </summary>
    Private _toutThread As System.Threading.Thread

    ''' <summary>
    ''' Runs as a background thread, so it does not keep the process alive on exit.
    ''' </summary>
    Private Sub ToutTh()
        Try
            If _toutThread IsNot Nothing Then Return
            Dim th As New System.Threading.Thread(AddressOf Tout)
            th.IsBackground = True
            _toutThread = th
            th.Start()
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Never returns. Every 200 ms it consumes the busy flag: a set flag is reset and ShowLoading
    ''' is raised, otherwise HideLoading is raised. Loading therefore stays visible only while some
    ''' handler keeps setting the flag. Subscribers run on this thread, not the UI thread.
    ''' </summary>
    Private Sub Tout()
        While (True)


            If Com.IsEveing Then
                Com.IsEveing = False

                RaiseEvent ReAction("ShowLoading", ShowMsg)
            Else
                RaiseEvent ReAction("HideLoading", ShowMsg)
            End If
            System.Threading.Thread.Sleep(200)
        End While
    End Sub
    ''' <summary>
    ''' Starts the loading poller, on the first load only, and the file check on their own threads
    ''' once the control is loaded.
    ''' </summary>
    Private Sub ScrollBox_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ToutTh()
        ModiCheck()

    End Sub


    ''' <summary>
    ''' Sets up a CheckClass with paths under the program's base directory and runs it on a new
    ''' thread. Results come back through Check_ReCheck.
    ''' </summary>
    Private Sub ModiCheck()
        Try
            Dim cc As New CheckClass
            AddHandler cc.ReCheck, AddressOf Check_ReCheck
            cc.Check = AppDomain.CurrentDomain.BaseDirectory & Com.CheckF
            cc.Elite = Com.MyElite
            cc.File = AppDomain.CurrentDomain.BaseDirectory & Com.MyCheck
            Dim th As New System.Threading.Thread(AddressOf cc.run)
            th.Start()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Any report other than "CheckOver" is appended to Com.CheckStr in brackets, so "a" then "b"
    ''' gives "[a][b]". On "CheckOver" the collected string, the Cid and the action name are posted
    ''' to Com.Server on another thread.
    ''' </summary>
    Private Sub Check_ReCheck(ByVal re As String)
        If re = "CheckOver" Then
            Dim myapp As New List(Of KeyValuePair(Of String, String))
            myapp.Add(New KeyValuePair(Of String, String)("Action", "CheckFile"))
            myapp.Add(New KeyValuePair(Of String, String)("Cid", Com.Cid))
            myapp.Add(New KeyValuePair(Of String, String)("File", Com.CheckStr))


            Dim post As New HttpPost(Com.Server, myapp)
            AddHandler post.ReGet, AddressOf post_ReGet
            Dim thp As New System.Threading.Thread(AddressOf post.Send)
            thp.Start()
        Else
            Com.CheckStr = Com.CheckStr & "[" & re & "]"
        End If
    End Sub
    ''' <summary>
    ''' The server reply has no effect here.
    ''' </summary>
    Private Sub post_ReGet(ByVal s As String)
    End Sub
    ''' <summary>
    ''' Runs the DoEvents helper, with its busy reports routed into the shared flag.
    ''' </summary>
    Private Sub Doevent()
        Dim d As New DoEvents
        AddHandler d.ReEv, AddressOf DoE_ReEv
        d.DoEvents()
    End Sub
    Public Property Ptyp() As String
        Get
            Return _Ptyp
        End Get
        Set(ByVal value As String)
            _Ptyp = value

        End Set
    End Property

    ''' <summary>
    ''' Prints every page when id &lt;= 0, otherwise only the one-based page id. Users without Bind
    ''' = "True" get a message and ShowWx. Bound non-VIP users may only print Auto layouts in the
    ''' hard-pen kai font and are offered the switch first. The page images are built before the
    ''' print dialog opens.
    ''' </summary>
    Public Sub PrintPanel(ByVal id As Integer, ByVal FX As Boolean)

        If Com.uInfo.Bind = "True" Then
            If Com.uInfo.Vip <> "True" Then
                If Ptyp = "Auto" Then
                    ' Fonts with no zh-cn family name come back as "UnKnow" and so always lead to
                    ' this prompt.
                    If GetFontName(Com.NewP.Font) <> "硬笔楷书" Then
                        If MsgBox("因字体版权限制，本人需筹备资金支付字体使用费用，以免官司缠身，实属无奈" & vbCrLf & vbCrLf & "非VIP用户将不再提供除硬笔楷书之外的其他字体的字帖打印及图片保存功能，请体谅，谢谢合作。" & vbCrLf & vbCrLf & "点击确认程序将自动替换为硬笔楷书，否则将取消当前操作。", MsgBoxStyle.OkCancel, "易字帖友情提示") = MsgBoxResult.Ok Then
                            Tool = "硬笔"
                            Shuti = "楷书"
                            ' Accepting reloads the font and resizes every panel before printing
                            ' continues.
                            ModiTool()
                        Else
                            RaiseEvent ReAction("ShowDo", "")
                            Return
                        End If
                    End If
                    ' For these users the footer's main header is set and made visible, then
                    ' copied to all panels.
                    Com.MyFooter.MainHeader.Text = "易字帖专业的字帖生成打印软件"
                    Com.MyFooter.MainHeader.IsShow = True
                    ModFoot()

                Else
                    ' Non-Auto layouts are refused for non-VIP users. Both branches end with
                    ' ShowDo.
                    If Sty = "BhDan" Or Sty = "BhDuo" Then
                        MsgBox("当前模块正在开发中，暂不对普通用户开放，请体谅，谢谢合作。", MsgBoxStyle.OkCancel, "权限错误：")
                        RaiseEvent ReAction("ShowDo", "")
                        Return

                    Else
                        MsgBox("因字体版权限制，固定模板暂不对普通用户开放，请体谅，谢谢合作。", MsgBoxStyle.OkCancel, "权限错误：")
                        RaiseEvent ReAction("ShowDo", "")
                        Return
                    End If
                End If


            End If

            ' Cleared so that only bitmaps from this run are printed.
            Com.BtmLi.Clear()
            ' Starts from the default printer's A4 media entry, which is Nothing if that printer
            ' does not list A4. The loops below replace it with each panel's Psize, so the last
            ' panel's size is used.
            Dim pddevice = Printing.LocalPrintServer.GetDefaultPrintQueue
            Dim attr As PageMediaSize
            attr = (From x As PageMediaSize In pddevice.GetPrintCapabilities().PageMediaSizeCapability
                    Where x.PageMediaSizeName = PageMediaSizeName.ISOA4 Select x).FirstOrDefault()
            Try

                If id <= 0 Then
                    For Each m As MainPanel In CtrlBox.Children
                        attr = New PageMediaSize(m.Psize.Width, m.Psize.Height)
                        ' Renders each page in turn on the same panel and appends its bitmap. With
                        ' Com.Pnum = 3, three images are added, for pages 0 to 2.
                        For i As Integer = 0 To Com.Pnum - 1
                            RaiseEvent RePrint("Print", "正在生成第" & i + 1 & "页")
                            Me.ModiConPrint(i)
                            RaiseEvent RePrint("Print", "正在将第" & i + 1 & "页载入打印队列")
                            Me.ModiConPrint(i)
                            Com.BtmLi.Add(m.SaveMem())
                        Next
                    Next

                Else
                    ' Twice, as above, so WPF lays the page out before SaveMem renders it.
                    ModiConPrint(id - 1)
                    ModiConPrint(id - 1)
                    For Each m As MainPanel In CtrlBox.Children
                        attr = New PageMediaSize(m.Psize.Width, m.Psize.Height)
                        Com.BtmLi.Add(m.SaveMem())
                    Next
                End If
                ' Cancelling the dialog leaves the rendered images in Com.BtmLi until the next
                ' clear.
                Dim dlg As New PrintDialog
                Dim ok = dlg.ShowDialog()
                If ok = True Then


                    ' Builds a preview window from the allpage.xaml layout, the media size and the
                    ' collected bitmaps.
                    Dim prw As New PrintPreviewWindow("control/allpage.xaml", attr, Com.BtmLi, New ImageRender)

                    ' Builds the flow document that is printed, using the same layout and bitmaps.
                    Dim doc As FlowDocument = prw.LoadDocumentAndRender("control/allpage.xaml", Com.BtmLi, New ImageRender())

                    ' Printing is queued at ApplicationIdle priority, so it runs after pending
                    ' layout and rendering work on the dispatcher.
                    Dispatcher.BeginInvoke(New DoPrintMethod(AddressOf DoPrint), System.Windows.Threading.DispatcherPriority.ApplicationIdle, dlg, (CType(doc, IDocumentPaginatorSource)).DocumentPaginator)


                End If
                ' Raised whether the dialog was accepted or not.
                RaiseEvent RePrint("Over", "")
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        Else
            MsgBox("非公众号绑定用户，将不再提供字帖打印及图片保存功能，请体谅，谢谢合作")
            RaiseEvent ReAction("ShowWx", "")
            Return
        End If

    End Sub
    ''' <summary>
    ''' Signature matching DoPrint so it can be queued through Dispatcher.BeginInvoke.
    ''' </summary>
    Private Delegate Sub DoPrintMethod(ByVal pdlg As PrintDialog, ByVal paginator As DocumentPaginator)


    ''' <summary>
    ''' Sets the ticket orientation from Fx. Any other Fx value leaves the orientation chosen in the
    ''' dialog.
    ''' </summary>
    Private Sub DoPrint(ByVal pdlg As PrintDialog, ByVal paginator As DocumentPaginator)


        Select Case Fx
            Case "横向"

                pdlg.PrintTicket.PageOrientation = System.Printing.PageOrientation.Landscape
            Case "纵向"

                pdlg.PrintTicket.PageOrientation = System.Printing.PageOrientation.Portrait
        End Select
        pdlg.PrintTicket.PageBorderless = System.Printing.PageBorderless.Unknown
        pdlg.PrintDocument(paginator, "易字帖")

    End Sub
    Private Sub o_RePr(ByVal r As String)
        Select Case r
            Case "Next"

        End Select
    End Sub
    ''' <summary>
    ''' Panels raise RePnum. During a single-page save (SaveAct set, SaveAll not set), each panel
    ''' writes its bitmap under the NowPath name into the 我的字帖 folder. Whole-document saves write
    ''' inside SavePanel's loop instead, so this does nothing then.
    ''' </summary>
    Private Sub btn_RePnum(ByVal id As Integer)
        For Each m As MainPanel In CtrlBox.Children
            If SaveAct Then
                Dim se As String = ""
                If Not SaveAll Then
                    se = AppDomain.CurrentDomain.BaseDirectory & "我的字帖"
                    m.SaveBtm(NowPath, se)
                End If

            End If

        Next
    End Sub
    ''' <summary>
    ''' Uses the same permission gate as PrintPanel. When id &lt;= 0 it writes each page as a
    ''' numbered PNG into a new timestamp folder. Otherwise it renders page id and lets the panels
    ''' save it through btn_RePnum. It then offers to open the result.
    ''' </summary>
    Public Sub SavePanel(ByVal id As Integer)
        Try
            If Com.uInfo.Bind = "True" Then
                If Com.uInfo.Vip <> "True" Then
                    If Ptyp = "Auto" Then
                        If GetFontName(Com.NewP.Font) <> "硬笔楷书" Then
                            If MsgBox("因字体版权限制，本人需筹备资金支付字体使用费用，以免官司缠身，实属无奈" & vbCrLf & vbCrLf & "非VIP用户将不再提供除硬笔楷书之外的其他字体的字帖打印及图片保存功能，请体谅，谢谢合作。" & vbCrLf & vbCrLf & "点击确认程序将自动替换为硬笔楷书，否则将取消当前操作。", MsgBoxStyle.OkCancel, "易字帖友情提示") = MsgBoxResult.Ok Then
                                Tool = "硬笔"
                                Shuti = "楷书"
                                ModiTool()
                            Else
                                RaiseEvent ReAction("ShowDo", "")
                                Return
                            End If
                        End If
                        Com.MyFooter.MainHeader.Text = "易字帖专业的字帖生成打印软件"
                        Com.MyFooter.MainHeader.IsShow = True
                        ModFoot()


                    Else
                        If Sty = "BhDan" Or Sty = "BhDuo" Then
                            MsgBox("当前模块正在开发中，暂不对普通用户开放，请体谅，谢谢合作。", MsgBoxStyle.OkCancel, "权限错误：")
                            RaiseEvent ReAction("ShowDo", "")
                            Return
                        Else
                            MsgBox("因字体版权限制，固定模板暂不对普通用户开放，请体谅，谢谢合作。", MsgBoxStyle.OkCancel, "权限错误：")
                            RaiseEvent ReAction("ShowDo", "")
                            Return
                        End If
                    End If
                End If

                ' Must be set before rendering, because btn_RePnum only saves while this flag is
                ' true.
                SaveAct = True
                ' A fresh timestamp per run keeps earlier saves. Two saves in the same second
                ' share the name.
                NowPath = Format(Now, "yyyyMMddHHmmss")
                Dim owner As Boolean = False
                Dim upath As String
                Dim spath As String
                If id <= 0 Then
                    SaveAll = True
                    upath = AppDomain.CurrentDomain.BaseDirectory & "\我的字帖\" & NowPath
                    ' The first page file is the one selected if the user opens the folder.
                    spath = upath & "\1.png"
                    For Each m As MainPanel In CtrlBox.Children
                        For i As Integer = 0 To Com.Pnum - 1
                            RaiseEvent RePrint("Save", "正在生成第" & i + 1 & "页")
                            Me.ModiConPrint(i)
                            RaiseEvent RePrint("Save", "正在保存第" & i + 1 & "页")
                            Me.ModiConPrint(i)
                            ' File names count from 1, so page index 0 is saved as 1.
                            m.SaveBtm(i + 1, upath)
                        Next
                    Next
                Else
                    SaveAll = False
                    RaiseEvent RePrint("Save", "正在生成第" & id & "页")
                    ModiConPrint(id - 1)
                    upath = AppDomain.CurrentDomain.BaseDirectory & "我的字帖"
                    ' File path of the single page that btn_RePnum writes, used for selection in
                    ' the folder view.
                    spath = upath & "\" & NowPath & ".png"
                    RaiseEvent RePrint("Save", "正在保存第" & id & "页")
                    ModiConPrint(id - 1)
                End If

                ' SaveAct is only reset after the user answers this box.
                If MsgBox("字帖已经保存图片路径到：" & upath & "。是否打开路径查看？", MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
                    owner = True
                Else
                    owner = False
                End If
                SaveAct = False

                If owner Then
                    ' Opens the folder view with spath selected.
                    Dim current As New FordOpen
                    current.SelectFile(spath)
                End If

                RaiseEvent RePrint("Over", "")
            Else
                MsgBox("非公众号绑定用户，将不再提供字帖打印及图片保存功能，请体谅，谢谢合作")
                RaiseEvent ReAction("ShowWx", "")
                Return
            End If
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
            SaveAct = False
            RaiseEvent RePrint("Over", ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Returns the font's zh-cn family name, or "UnKnow" when none exists. A null font throws on
    ''' FamilyNames, so Com.NewP.Font must be set before printing or saving.
    ''' </summary>
    Private Function GetFontName(f As FontFamily) As String
        Dim lfd As LanguageSpecificStringDictionary = f.FamilyNames
        Dim key As XmlLanguage = XmlLanguage.GetLanguage("zh-cn")

        Dim bc As Boolean = lfd.ContainsKey(key)
        If bc Then
            Dim tmp As String = Nothing
            Dim b As Boolean = lfd.TryGetValue(key, tmp)
            If b Then

                Return tmp
            Else

                Return "UnKnow"
            End If
        Else
            Return "UnKnow"
        End If
    End Function

End Class
