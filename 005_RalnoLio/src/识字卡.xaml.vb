' A card control with a 拼音 area, a 汉字 area and text rows for 部首, 笔画, 组词 and 结构, all sized from the
' width of the 卡 model. SetS sizes the two areas. SetAll copies the card's colors, fonts and
' borders into them, then calls LoadMe, which creates or reuses the rows listed in 卡.组合 before
' SetAll styles those rows. A double-click on a row or on the 拼音 area raises 返回指令 with the card
' number and the card serialized as JSON.
Imports FenmetraControls
Imports 展示
Imports 模板
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Ink
Imports CyvoTo
Imports System.Windows.Interop
Imports Newtonsoft.Json
Imports Microsoft.Win32

Public Class 识字卡
    Public Property 卡 As New 字卡
    Public Event 返回指令(ByVal 指令 As 单元事件, ByVal 编号 As 事件内容)
    ''' <summary>
    ''' Rows created so far, in creation order; each row is also a child of Sbox and is looked up by
    ''' Name.
    ''' </summary>
    Dim Li As New List(Of 文本框)
    ''' <summary>
    ''' For a card width of 200, 拼音 becomes 200×100 and 汉字 200×200, while the control takes the
    ''' card's full width and height.
    ''' </summary>
    Public Sub SetS()
        拼音.M.尺寸 = New Size(卡.尺寸.Width, 卡.尺寸.Width / 2)
        汉字.M.尺寸 = New Size(卡.尺寸.Width, 卡.尺寸.Width)
        Me.Width = 卡.尺寸.Width
        Me.Height = 卡.尺寸.Height
        拼音.SetSize(False)
        汉字.SetSize(False)
    End Sub
    Public Sub SetAll()
        ' Largest side of the card border, at least 1; a border of 2,3,2,3 gives 3, which becomes
        ' 汉字's top and bottom border.
        Dim b = New Double() {卡.边框.Left, 卡.边框.Top, 卡.边框.Right, 卡.边框.Bottom, 1}.Max
        拼音.M.边框 = New Thickness(0)
        汉字.M.边框 = New Thickness(0, b, 0, b)
        边框.BorderThickness = 卡.边框
        汉字.M.底格 = 卡.底格
        拼音.M.底格颜色 = 卡.底格颜色
        拼音.M.底格透明 = 卡.底格透明
        汉字.M.底格颜色 = 卡.底格颜色
        汉字.M.底格透明 = 卡.底格透明
        拼音.M.线框颜色 = 卡.线框颜色
        拼音.M.线框透明 = 卡.线框透明
        汉字.M.线框颜色 = 卡.线框颜色
        汉字.M.线框透明 = 卡.线框透明
        汉字.M.文字透明 = 卡.文字透明
        汉字.M.文字颜色 = 卡.文字颜色
        汉字.M.字体 = 卡.字体
        汉字.M.字号 = 卡.字号
        拼音.M.字号 = 卡.字号 / 2.1
        汉字.M.字样 = 卡.字样
        边框.BorderBrush = 卡.线框颜色
        边框.Opacity = 卡.线框透明 / 100
        汉字.M.字样 = 卡.字样
        汉字.M.卡片 = 卡.卡片
        拼音.M.卡片 = 卡.卡片
        拼音.M.状态 = 内容类型.拼音
        拼音.M.底格 = New DLineS With {.Name = "DL_两线三_Ge"}
        拼音.SetAll()
        汉字.SetAll()
        ' The rows must exist before the loop below styles them, so LoadMe has to run first.
        LoadMe()
        Li.ForEach(Sub(x)
                       x.BorderBrush = 颜色.笔刷(CInt(卡.线框透明), 卡.线框颜色.Color)
                       x.文.适应 = False
                       x.文.边框 = New Thickness(0, 0, 0, 1)
                       ' Each pass clears the last row's border, so every row except the final one
                       ' ends with a 1-pixel bottom line.
                       Li.Last.文.边框 = New Thickness(0)
                       x.文.边色 = 卡.线框颜色
                       x.文.边透 = CInt(卡.线框透明)
                       x.文.卡片 = 卡.卡片
                       x.文.字体 = 卡.标注字体
                       x.文.字号 = 卡.标注字号
                       x.文.尺寸 = New Size(卡.尺寸.Width, 卡.尺寸.Width / 4)
                       x.输入()
                       x.更新("")
                   End Sub)
    End Sub
    Public Sub LoadMe()
        ' Heights follow the card width: 拼音 gets half, 汉字 the full width and each text row a
        ' quarter, so a card 200 wide gives 100, 200 and 50. Kinds missing from 组合 keep their
        ' current height.
        For I As Integer = 0 To 卡.组合.Count - 1
            Select Case 卡.组合(I)
                Case 字卡子类.拼音
                    拼音.Height = 卡.尺寸.Width / 2
                Case 字卡子类.部首
                    文本("部首").Height = 卡.尺寸.Width / 4
                Case 字卡子类.汉字
                    汉字.Height = 卡.尺寸.Width
                Case 字卡子类.笔画
                    文本("笔画").Height = 卡.尺寸.Width / 4
                Case 字卡子类.组词
                    文本("组词").Height = 卡.尺寸.Width / 4
                Case 字卡子类.结构
                    文本("结构").Height = 卡.尺寸.Width / 4
            End Select
        Next
    End Sub
    ''' <summary>
    ''' Returns the row named S and creates it on first use. A new row gets the double-click
    ''' handler, joins Li and is added to Sbox, so repeated calls don't duplicate it. Its type,
    ''' template flag and placeholder text are reset on every call.
    ''' </summary>
    Private Function 文本(ByVal S As String) As 文本框
        Dim W = New 文本框
        Dim Q = Li.FindIndex(Function(x) x.Name = S)
        If Q >= 0 Then
            W = Li(Q)
        Else

            W.Name = S
            AddHandler W.PreviewMouseDoubleClick, AddressOf Label_PreviewMouseDoubleClick
            Li.Add(W)
            Sbox.Children.Add(W)
        End If
        Select Case S
            Case "部首"
                W.文.类型 = 文本类型.部首
                W.文.为模 = True
                W.文.内容 = "部首：X"
            Case "笔画"
                W.文.类型 = 文本类型.笔数
                W.文.为模 = True
                W.文.内容 = "笔数：X画"
            Case "组词"
                W.文.类型 = 文本类型.组词
                W.文.为模 = True
                W.文.内容 = "组词：X"
            Case "结构"
                W.文.类型 = 文本类型.结构
                W.文.为模 = True
                W.文.内容 = "结构：X结构"
        End Select
        Return W
    End Function
    ''' <summary>
    ''' Every row sends the card's number and the card as a cell (卡.转单元), whose 卡片 names the page's card.
    ''' </summary>
    Private Sub Label_PreviewMouseDoubleClick(sender As Object, e As MouseButtonEventArgs)
        ' sender is cast to 文本框, so only those rows can carry this handler; a name outside the
        ' four cases raises nothing.
        Dim h As String = CType(sender, 文本框).Name
        Dim U As New 事件内容
        U.编号 = 卡.编号
        U.信息 = JsonConvert.SerializeObject(卡.转单元)
        Select Case h
            Case "部首"
                RaiseEvent 返回指令(单元事件.部首选择, U)
            Case "笔画"
                RaiseEvent 返回指令(单元事件.笔画选择, U)
            Case "组词"
                RaiseEvent 返回指令(单元事件.组词选择, U)
            Case "结构"
                RaiseEvent 返回指令(单元事件.结构选择, U)
        End Select
    End Sub

    ''' <summary>
    ''' Sends the same payload as the row handler, but always with 拼音选择.
    ''' </summary>
    Private Sub DWB_PreviewMouseDoubleClick(sender As Object, e As MouseButtonEventArgs)
        Dim U As New 事件内容
        U.编号 = 卡.编号
        U.信息 = JsonConvert.SerializeObject(卡.转单元)
        RaiseEvent 返回指令(单元事件.拼音选择, U)
    End Sub
    Public Sub 取消多选()
        拼音.取消多选()
        汉字.取消多选()
    End Sub

    Private Sub 识字卡_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        拼音.M.底格 = New DLineS With {.Name = "DL_两线三_Ge"}
        拼音.M.状态 = 内容类型.拼音
        ' Removing the handler before adding it keeps it attached once, even when Loaded fires
        ' again.
        RemoveHandler 拼音.PreviewMouseDoubleClick, AddressOf DWB_PreviewMouseDoubleClick
        AddHandler 拼音.PreviewMouseDoubleClick, AddressOf DWB_PreviewMouseDoubleClick
    End Sub


End Class
