' A WPF card for one character: a large character pane (Mpin), a pinyin row (PYLI), a stroke-order
' strip (笔顺) and a two-row practice grid (练字区), all sized from the shared template 卡. SetCon must
' run first because it gives each child its own copy of 卡 and sets the layout. SetCard then fills
' the children from a Card, and SetB, SetD and SetDi copy border, background and grid settings
' from 卡 into each child. Double-clicks on the labels raise 返回指令 with the card's 编号 so the host
' handles editing.
Imports System.Windows
Imports System.Windows.Input
Imports CyvoTo
Imports Newtonsoft.Json

Public Class Cp_006
    Public Property 卡 As New 模板.字卡 With {.卡片 = New Card With {.汉字 = "我"}}
    Public Event 返回指令(指令 As 模板.单元事件, 编号 As 模板.事件内容)

    ''' <summary>
    ''' Round-trips 卡 through JSON to get an independent copy, so a child's size or font changes
    ''' never alter 卡 or another child.
    ''' </summary>
    Private Function 新卡() As 模板.字卡
        Dim js = JsonConvert.SerializeObject(卡)
        Return JsonConvert.DeserializeObject(Of 模板.字卡)(js)
    End Function

    Public Sub SetCon()
        Mpin.卡 = 新卡()
        ' The main pane spans 2 cells by 3 cells; a 60x60 cell gives 120x180.
        Mpin.卡.尺寸 = New Size(卡.尺寸.Width * 2, 卡.尺寸.Height * 3)
        Mpin.卡.字号 = 100
        Mpin.SetCon()
        Mpin.SetS()
        Mpin.SetBD()
        Row2.Height = New GridLength(卡.尺寸.Height * 3)
        Row11.Height = New GridLength(卡.尺寸.Height + 1)
        Row12.Height = New GridLength(卡.尺寸.Height / 2 - 1)
        Col11.Width = New GridLength(卡.尺寸.Width * 2)

        PYLI.卡 = 新卡()
        ' Keeps the cell width and makes the height width*90/60, so a width of 60 gives a height
        ' of 90.
        PYLI.行.尺寸 = New Size(卡.尺寸.Width, 卡.尺寸.Width * 90 / 60)
        PYLI.行.列数 = 卡.列数 - 2
        PYLI.SetLen()

        笔顺.B = New 模板.笔顺 With {.编号 = 卡.编号, .单字 = "好", .行数 = 0,
            .形态 = 模板.笔画形态.追加, .例字 = True, .间距 = -1, .尺寸 = New Size(28, 28), .字号 = 28, .长度 = 22}
        笔顺.B.文字颜色 = 颜色.描红笔刷
        笔顺.SetLen()
        Dim Src As String = ""
        ' Y only takes the value 0, so x is 0 and Src becomes ",2,5,8" before 去首尾.
        For Y = 0 To 0
            Dim x = 卡.列数 * Y
            Src = Src & "," & (x + 2) & "," & (x + 5) & "," & (x + 8)
        Next
        Src = 替换.去首尾(Src)


        练字区.L = New 模板.行 With {.行数 = 2, .列数 = 卡.列数, .尺寸 = 卡.尺寸,
         .底格 = 卡.底格, .可调 = Src, .锁定 = ""}
        练字区.AddLen(False, "")
        练字区.SetS(False)
        练字区.SetBD("")
        ' The window width is the column count times the cell width of the pinyin row's copy.
        Me.Width = 卡.列数 * PYLI.卡.尺寸.Width

    End Sub
    Public Sub SetCard(ByVal c As Card)
        ' Cards from another page are ignored.
        If c.页码 <> 卡.页码 Then Exit Sub
        卡.卡片 = c : 卡.编号 = c.编号
        ' Each child holds its own copy of 卡, so the card is assigned to each copy separately.
        Mpin.卡.卡片 = c
        Mpin.SetCon()
        PYLI.卡.卡片 = c
        PYLI.setCA()

        笔顺.SetPath(c)

        笔画.Content = "笔画:" & c.笔顺.笔画
        部首.Content = "部首:" & c.部首
        结构.Content = "结构:" & c.结构
        组词.Content = "组词:" & c.词组
        标题.Content = c.造句
        标题.FontFamily = 模板.字体库.正楷
        练字区.L.内容 = c.汉字
        练字区.SetC("")

    End Sub
    Public Sub SetBD()
        SetB()
        SetD()
    End Sub
    Public Sub SetB()
        ' The children's copies do not follow 卡, so each setting is copied in before that child's
        ' refresh call.
        Mpin.卡.线框透明 = 卡.线框透明
        Mpin.卡.线框颜色 = 卡.线框颜色
        Mpin.SetB()
        PYLI.卡.线框透明 = 卡.线框透明
        PYLI.卡.线框颜色 = 卡.线框颜色
        PYLI.SetB()
        练字区.L.线框颜色 = 卡.线框颜色
        练字区.L.线框透明度 = 卡.线框透明
        练字区.SetB()
        笔画.BorderBrush = 颜色.笔刷(CInt(卡.线框透明), 卡.线框颜色.Color)
        部首.BorderBrush = 颜色.笔刷(CInt(卡.线框透明), 卡.线框颜色.Color)
        结构.BorderBrush = 颜色.笔刷(CInt(卡.线框透明), 卡.线框颜色.Color)
        组词.BorderBrush = 颜色.笔刷(CInt(卡.线框透明), 卡.线框颜色.Color)
        BD1.BorderBrush = 颜色.笔刷(CInt(卡.线框透明), 卡.线框颜色.Color)
        BD2.BorderBrush = 颜色.笔刷(CInt(卡.线框透明), 卡.线框颜色.Color)
        BD3.BorderBrush = 颜色.笔刷(CInt(卡.线框透明), 卡.线框颜色.Color)
    End Sub
    Public Sub SetD()
        Mpin.卡.底格颜色 = 卡.底格颜色
        Mpin.卡.底格透明 = 卡.底格透明
        Mpin.SetD()
        PYLI.卡.底格透明 = 卡.底格透明
        PYLI.卡.底格颜色 = 卡.底格颜色
        PYLI.SetD()
        练字区.L.底格颜色 = 卡.底格颜色
        练字区.L.底格透明度 = 卡.底格透明
        练字区.SetD()
    End Sub
    Public Sub SetDi()
        Mpin.卡.底格 = 卡.底格
        Mpin.SetHDI()
        PYLI.卡.底格 = 卡.底格
        PYLI.SetDi()
        练字区.L.底格 = 卡.底格
        练字区.SetDI()
    End Sub

    Private Sub 笔画_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs)

    End Sub

    Private Sub 部首_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs)
        ' The host receives the kind of request and the current card's 编号.
        RaiseEvent 返回指令(模板.单元事件.部首选择, New 模板.事件内容(卡.编号))
    End Sub

    Private Sub 结构_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs)
        RaiseEvent 返回指令(模板.单元事件.结构选择, New 模板.事件内容(卡.编号))
    End Sub

    Private Sub 组词_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs)
        RaiseEvent 返回指令(模板.单元事件.组词选择, New 模板.事件内容(卡.编号))
    End Sub

    Private Sub 标题_PreviewMouseDoubleClick(sender As Object, e As MouseButtonEventArgs)
        RaiseEvent 返回指令(模板.单元事件.造句输入, New 模板.事件内容(卡.编号))
    End Sub

    Public Sub 取消多选()
        PYLI.取消多选()
        Mpin.取消多选()
    End Sub
End Class
