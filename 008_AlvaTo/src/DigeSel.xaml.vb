' Shows a picker window of background grid (底格) tiles and reports the user's choice to its owner
' through the 返回指令 event. Loaded builds the tiles in a fixed order: built-in names from Li, then
' every PNG in the 底格\自制 folder, then a load tile and an add tile. Picking a built-in or custom
' tile sets only L.底格.Name, while loading an external file replaces L.底格 as a whole; both then
' send L as JSON with 单元事件.内容更新选中单元. Every event carries the 编号 set on the window, so the owner
' should set it before each showing.
Imports Newtonsoft.Json
Imports System.ComponentModel
Imports System.IO
Imports System.Printing
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Media
Imports System.Windows.Threading
Imports RalnoLio.模板

Public Class DigeSel

    ''' <summary>
    ''' Copied into every 事件内容 this window raises; -2 is sent if the owner never sets it.
    ''' </summary>
    Public Property 编号 As Integer = -2
    Public Property 底格 As String = ""
    Public Property 版本 As CyvoTo.软件版本 = Nothing
    Public Property 标记号 As Long = -1

    ''' <summary>
    ''' Only its Name is used, as a carrier for the current grid name inside the Loaded loop.
    ''' </summary>
    Dim Pd As New RalnoLio.PathDige(New Windows.Size(80, 80))
    Dim Li As New List(Of String)

    Public Property L As New RalnoLio.模板.行

    Public Event 返回指令(ByVal 指令 As RalnoLio.模板.单元事件, 编号 As RalnoLio.模板.事件内容)
    ''' <summary>
    ''' Files found by Get_Di, kept after Loaded finishes.
    ''' </summary>
    Dim FL As List(Of FileInfo)
    ''' <summary>
    ''' Cancelling the close keeps this instance alive, so L and the built tiles are reused the next
    ''' time it is shown.
    ''' </summary>
    Private Sub DigeSel_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        Me.Hide()
        e.Cancel = True
    End Sub

    Private Sub DigeSel_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        Li.Add("八卦格")
        Li.Add("八卦1")
        Li.Add("八卦2")
        Li.Add("八卦3")
        Li.Add("八眸格")
        Li.Add("九宫格")
        Li.Add("井字格")
        Li.Add("虚宫格")
        Li.Add("小米格")
        Li.Add("方圆格")
        Li.Add("方圆1")
        Li.Add("方圆2")
        Li.Add("方圆3")
        Li.Add("方圆4")
        Li.Add("方圆5")
        Li.Add("方圆6")
        Li.Add("方圆7")
        Li.Add("回字格")
        Li.Add("回字1")

        Li.Add("DL_HUITIANXU_GE")
        Li.Add("DL_MISHIHHUIXU_GE")
        Li.Add("DL_HUIMIXU_GE")
        Li.Add("DL_MIXU_GE")
        Li.Add("DL_TIXIAN_GE")

        Li.Add("回字5")
        Li.Add("菱形格")
        Li.Add("菱形1")
        Li.Add("菱形2")
        Li.Add("菱形3")
        Li.Add("钻石格")
        Li.Add("钻石1")
        Li.Add("钻石2")
        Li.Add("钻石3")
        Li.Add("米字格")
        Li.Add("米格1")
        Li.Add("米格2")
        Li.Add("米格3")
        Li.Add("田字格")
        Li.Add("DL_TIANXU_GE")
        Li.Add("DL_田字000_Ge")

        Li.Add("DL_左右约束_Ge")

        Li.Add("DL_HuaPoPo_Ge")
        Li.Add("DL_HuaPoPo2_Ge")


        ' Tiles are added to WpBox in the same order as Li, since i Mod Li.Count is just i here.
        For i = 0 To Li.Count - 1
            Dim Pb As New RalnoLio.DWB()
            AddHandler Pb.PreviewMouseLeftButtonUp, AddressOf Pb_PreviewMouseLeftButtonUp
            Pb.M.尺寸 = New Size(80, 80)
            Pb.Margin = New Thickness(5)
            Pb.Background = New SolidColorBrush(Color.FromRgb(255, 255, 255))
            Pd.Name = Li(i Mod Li.Count)
            ' The tile's 底格.Name is what the click handler sends back as 底格, so it must equal
            ' the grid name.
            Pb.Name = Pd.Name
            ' The click handler reads this 底格.Name late-bound from the sender, so it is the value
            ' returned as the chosen grid.
            Pb.M.底格 = New RalnoLio.DLineS With {.Name = Li(i)}
            Pb.M.边框 = New Thickness(1)
            Pb.提示 = "点击使用该底格"
            Pb.SetSize(False)
            Pb.SetBD()
            WpBox.Children.Add(Pb)

        Next
        ' Runs after the built-in loop and before the two action tiles are added, which places
        ' custom tiles between them.
        Get_Di()


        Dim Pl As RalnoLio.DWB
        Dim Pc As RalnoLio.DWB

        Pl = New RalnoLio.DWB()
        ' Bound to PreviewMouseUp, so a single release of any mouse button opens the file picker.
        AddHandler Pl.PreviewMouseUp, AddressOf 载入_PreviewMouseDoubleClick
        With Pl.M
            .Id = 10000
            .尺寸 = New Size(80, 80)
            .底格 = New RalnoLio.DLineS With {.Name = "方格"}
            .字号 = 45
            .字体 = RalnoLio.模板.字体库.M图标
            .卡片.汉字 = CyvoTo.替换.图标输入("F090")
            .边框 = New Thickness(1)
        End With
        Pl.提示 = "双击加载外部底格"
        Pl.Margin = New Thickness(5)
        Pl.SetCon("")
        Pl.SetSize(False)
        Pl.SetBD()
        WpBox.Children.Add(Pl)

        Pc = New RalnoLio.DWB()
        AddHandler Pc.PreviewMouseUp, AddressOf 添_PreviewMouseDoubleClick
        With Pc.M
            .Id = 10000
            .尺寸 = New Size(80, 80)
            .底格 = New RalnoLio.DLineS With {.Name = "方格"}
            .字号 = 45
            .字体 = RalnoLio.模板.字体库.M图标
            .卡片.汉字 = CyvoTo.替换.图标输入("F055")
            .边框 = New Thickness(1)
        End With
        Pc.提示 = "双击设计自己的专属底格"
        Pc.Margin = New Thickness(5)
        Pc.SetCon("")
        Pc.SetSize(False)
        Pc.SetBD()
        WpBox.Children.Add(Pc)

    End Sub

    ''' <summary>
    ''' Adds one tile for each file whose extension, compared case-insensitively, is .png; other
    ''' files in the folder are skipped.
    ''' </summary>
    Private Sub Get_Di()

        Dim functionFord As New CyvoTo.Ford
        Dim 文件夹 = AppDomain.CurrentDomain.BaseDirectory + "底格\自制\"

        functionFord.BulidMoreFord(文件夹)
        FL = functionFord.GetAllFF(文件夹, True)
        For Each item In FL

            If item.Extension.ToLower = ".png" Then

                ' For "my grid.png" this gives "FFmy grid", the name the click handler sends back.
                Dim 标_名 = "FF" & item.Name.Replace(item.Extension, "")

                Dim Pb As New RalnoLio.DWB()
                AddHandler Pb.PreviewMouseLeftButtonUp, AddressOf Pb_PreviewMouseLeftButtonUp
                Pb.M.尺寸 = New Size(80, 80)
                Pb.Margin = New Thickness(5)
                Pb.Background = New SolidColorBrush(Color.FromRgb(255, 255, 255))
                ' WPF element names accept only letters, digits and underscores here, so "FFmy
                ' grid" becomes "FFmy_grid"; the unaltered name goes to 底格.Name instead.
                Pb.Name = System.Text.RegularExpressions.Regex.Replace(标_名, "[^\p{L}\p{Nd}_]", "_")
                Pb.M.底格.Name = 标_名
                Pb.M.边框 = New Thickness(1)
                Pb.提示 = "点击使用该底格"
                Pb.SetSize(True)
                Pb.SetBD()
                WpBox.Children.Add(Pb)
            End If

        Next

    End Sub


    ''' <summary>
    ''' sender.M.底格.Name is read late-bound. L is sent as JSON with only 底格.Name changed.
    ''' </summary>
    Private Sub Pb_PreviewMouseLeftButtonUp(sender As Object, e As MouseButtonEventArgs)


        底格 = sender.M.底格.Name
        ' All other fields of L keep their earlier values, including any grid data left by a
        ' previous external load.
        Me.L.底格.Name = 底格


        Dim Info As New 事件内容
        Info.编号 = 编号

        Info.信息 = JsonConvert.SerializeObject(Me.L)

        RaiseEvent 返回指令(RalnoLio.模板.单元事件.内容更新选中单元, Info)
        ' Hidden only after the event, so handlers run while the window is still visible.
        Me.Hide()

    End Sub

    Private Sub 添_PreviewMouseDoubleClick(sender As Object, e As MouseButtonEventArgs)
        ' Any 版本 other than 2, including Nothing, gets the upgrade prompt, and no editing event is
        ' raised.
        If 版本 <> 2 Then

            Dim Info As New 事件内容
            Info.编号 = 编号
            Info.信息 = "非专业版用户暂时无法使用笔画添加功能，谢谢配合" & vbCrLf & "是否需要现在升级到专业版权限？"


            RaiseEvent 返回指令(RalnoLio.模板.单元事件.升级闲置版, Info)
            Return
        End If

        Dim d = TryCast(sender, RalnoLio.DWB).M

        Me.Hide()
        ' Unlike the pick handler, the window is hidden before the event is raised.
        RaiseEvent 返回指令(RalnoLio.模板.单元事件.编辑单字, New 事件内容(编号))

    End Sub

    Private Sub 载入_PreviewMouseDoubleClick(sender As Object, e As MouseButtonEventArgs)
        Try
            ' An empty result leaves the window and L untouched.
            Dim PngDir = New CyvoTo.Ford().GetAs(AppDomain.CurrentDomain.BaseDirectory + "底格", "底格文件 (*.png,*.jpg,*.jpeg)|*.png;*.jpg;*.jpeg")

            If PngDir <> "" Then

                Dim d = ""
                ' Generic images are read through their comment field and PNGs through 读PNG; any
                ' other suffix type returns silently.
                Select Case CyvoTo.文件.后缀(PngDir)
                    Case CyvoTo.文件.后缀类型.图片
                        d = CyvoTo.EXIF.Img.extractComment(PngDir)
                    Case CyvoTo.文件.后缀类型.PNG
                        d = CyvoTo.EXIF.Img.读PNG(PngDir)
                    Case Else
                        Return
                End Select

                ' A failure while reading or decrypting reaches the outer Catch, while a failure
                ' in FromData reaches the inner one, so the two show different warnings.
                d = New CyvoTo.MyDes().decrypt(d)


                Try

                    ' For this exact text the window stays open and L is not changed.
                    If d = "GeYIZITIE" Then

                        FenmetraControls.Msg.Warning("此底格为用户专属定制，仅定制者有权使用", 13, SizeToContent:=14)
                    Else
                        ' Unlike a tile pick, the whole 底格 object is replaced by one built from
                        ' the decrypted text.
                        Me.L.底格 = RalnoLio.DLineS.FromData(d)


                        Dim Info As New 事件内容
                        Info.编号 = 编号
                        Info.信息 = JsonConvert.SerializeObject(Me.L)

                        RaiseEvent 返回指令(RalnoLio.模板.单元事件.内容更新选中单元, Info)

                        Me.Hide()
                    End If


                Catch ex As Exception

                    FenmetraControls.Msg.Warning("无法加载此底格,请联系软件作者解决", 13, SizeToContent:=14)
                End Try


            End If

        Catch ex As Exception

            FenmetraControls.Msg.Warning("该底格文件无效或已经失效，请重新选择", 13, SizeToContent:=14)

        End Try

    End Sub

    ''' <summary>
    ''' Keeps the picker above other windows only while it is visible.
    ''' </summary>
    Private Sub MeIsVisibleChanged(ByVal sender As Object, ByVal e As System.Windows.DependencyPropertyChangedEventArgs) Handles Me.IsVisibleChanged
        If Me.Visibility = Windows.Visibility.Visible Then
            Me.Topmost = True
        Else
            Me.Topmost = False
        End If
    End Sub

End Class
