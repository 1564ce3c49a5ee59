Imports System.Windows.Media
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports CyvoTo
''' <summary>
''' The members of the page editor that its hosts call and its other pieces use without declaring:
''' loading M.控件库 onto the canvas, removing, renaming, locking, hiding and reordering elements,
''' aligning the selected ones (选择组, a comma list of 编号) and module editing.
''' </summary>
Partial Public Class Div_Ul
    Public Delegate Sub 操作EventHandler(指令 As 模板.操作类型, 控件 As 模板.控件)
    Public Delegate Sub 返回指令EventHandler(指令 As 模板.单元事件, 内容 As 模板.事件内容)

    ''' <summary>Which pictures a layer shows: all, only the foreground ones, or only the background ones.
    ''' A background layer places nothing but its pictures.</summary>
    Public Enum 类型
        全部
        前端
        背景
    End Enum
    Public Property 类 As 类型 = 类型.全部
    Public Property 版本 As 软件版本
    Public Property 页尺寸 As Size
    Public Property 名称 As String = ""
    Public Property 选择组 As String = ""
    Private 原位 As New Dictionary(Of FrameworkElement, Point)

    ''' <summary>A locked page takes no mouse input.</summary>
    Public Property 自锁 As Boolean
        Get
            Return Not MainCV.IsHitTestVisible
        End Get
        Set(value As Boolean)
            MainCV.IsHitTestVisible = Not value
        End Set
    End Property

    Public Sub New()
        InitializeComponent()
        图元组 = New List(Of ED_BOX)
        矢图组 = New List(Of ED_VEC)
        图片组 = New List(Of ED_IMG)
        笔顺组 = New List(Of ED_BSP)
        文本组 = New List(Of ED_Text)
        表格组 = New List(Of ED_LIP)
        模块组 = New List(Of ED_MOK)
        M = New 模板
        参 = New 模板.行
    End Sub

    ''' <summary>Every element on the canvas with the 编号 of the 控件 it shows.</summary>
    Private Iterator Function 元件() As IEnumerable(Of KeyValuePair(Of Long, FrameworkElement))
        For Each x In 表格组 : Yield New KeyValuePair(Of Long, FrameworkElement)(x.行.编号, x) : Next
        For Each x In 笔顺组 : Yield New KeyValuePair(Of Long, FrameworkElement)(x.行.编号, x) : Next
        For Each x In 图元组 : Yield New KeyValuePair(Of Long, FrameworkElement)(x.元.编号, x) : Next
        For Each x In 矢图组 : Yield New KeyValuePair(Of Long, FrameworkElement)(x.元.编号, x) : Next
        For Each x In 图片组 : Yield New KeyValuePair(Of Long, FrameworkElement)(x.图.编号, x) : Next
        For Each x In 文本组 : Yield New KeyValuePair(Of Long, FrameworkElement)(x.文.编号, x) : Next
        For Each x In 模块组 : Yield New KeyValuePair(Of Long, FrameworkElement)(x.M.编号, x) : Next
    End Function
    Private Function 元件(编号 As Long) As List(Of FrameworkElement)
        Return 元件().Where(Function(k) k.Key = 编号).Select(Function(k) k.Value).ToList()
    End Function

    ''' <summary>
    ''' Rebuilds the canvas from M.控件库, in Z序 order, each element locked and hidden as its 控件 says.
    ''' </summary>
    Public Sub 加载控件(Optional 提示 As String = "")
        If 提示 <> "" Then Trace.WriteLine(提示)
        删除控件()
        For Each C In M.控件库.OrderBy(Function(x) x.Z序).ToList()
            Try
                放置(C)
                锁定控件(C.编号)
                隐藏控件(C.编号)
            Catch ex As Exception
                Tlog.输出(ex)
            End Try
        Next
        提取控件("")
    End Sub

    Private Sub 放置(C As 模板.控件)
        Dim E As Object
        If 类 = 类型.背景 AndAlso C.类型 <> 模板.控件类型.图片 AndAlso C.类型 <> 模板.控件类型.SignImg Then Return
        Select Case C.类型
            Case 模板.控件类型.表格
                Dim T As New ED_LIP With {.版本 = 版本, .行 = JsonConvert.DeserializeObject(Of 模板.行)(C.数据)}
                表格组.Add(T) : E = T : AddHandler T.返回指令, AddressOf 接收指令 : AddHandler T.控件更新, AddressOf 控件更新
            Case 模板.控件类型.笔顺
                Dim T As New ED_BSP With {.版本 = 版本, .行 = JsonConvert.DeserializeObject(Of 模板.笔顺)(C.数据), .可选 = True}
                笔顺组.Add(T) : E = T : AddHandler T.返回指令, AddressOf 接收指令 : AddHandler T.控件更新, AddressOf 控件更新
            Case 模板.控件类型.图元
                Dim T As New ED_BOX With {.元 = JsonConvert.DeserializeObject(Of 模板.图元)(C.数据)}
                图元组.Add(T) : E = T : AddHandler T.返回指令, AddressOf 接收指令 : AddHandler T.控件更新, AddressOf 控件更新
            Case 模板.控件类型.矢图
                Dim T As New ED_VEC With {.元 = JsonConvert.DeserializeObject(Of 模板.图元)(C.数据)}
                矢图组.Add(T) : E = T : AddHandler T.返回指令, AddressOf 接收指令 : AddHandler T.控件更新, AddressOf 控件更新
            Case 模板.控件类型.图片, 模板.控件类型.SignImg
                Dim 图 = JsonConvert.DeserializeObject(Of 模板.图片)(C.数据)
                If (类 = 类型.背景 AndAlso Not 图.背景) OrElse (类 = 类型.前端 AndAlso 图.背景) Then Return
                Dim T As New ED_IMG With {.页尺寸 = 页尺寸, .从页 = 当前页, .图 = 图}
                图片组.Add(T) : E = T : AddHandler T.返回指令, AddressOf 接收指令 : AddHandler T.控件更新, AddressOf 控件更新
            Case 模板.控件类型.文本, 模板.控件类型.SignTxt
                Dim T As New ED_Text With {.文 = JsonConvert.DeserializeObject(Of 模板.文本)(C.数据)}
                T.文.扩展.总页.总页 = 总页数
                T.文.扩展.总页.当前 = 当前页
                文本组.Add(T) : E = T : AddHandler T.返回指令, AddressOf 接收指令 : AddHandler T.控件更新, AddressOf 控件更新
            Case 模板.控件类型.模组
                Dim T As New ED_MOK With {.M = JsonConvert.DeserializeObject(Of 模块)(C.数据)}
                T.M.参.扩展.总页.总页 = 总页数
                T.M.参.扩展.总页.当前 = 当前页
                模块组.Add(T) : E = T : AddHandler T.返回指令, AddressOf 接收指令 : AddHandler T.控件更新, AddressOf 控件更新
            Case Else
                Return
        End Select
        E.类型 = DragZoom.锁定分层
        MainCV.Children.Add(E)
        Select Case C.类型
            Case 模板.控件类型.图片, 模板.控件类型.SignImg
                E.加载(2, "", 0)
            Case 模板.控件类型.图元
                E.加载()
            Case 模板.控件类型.模组
                E.刷新控件(C.编号)
            Case 模板.控件类型.矢图
                E.加载("加载控件")
            Case Else
                E.加载("", 0)
        End Select
        Dim P As Point = JObject.Parse(C.数据).SelectToken("坐标").ToObject(Of Point)()
        Canvas.SetLeft(E, P.X)
        Canvas.SetTop(E, P.Y)
    End Sub

    ''' <summary>Takes every element off the canvas.</summary>
    Public Sub 删除控件()
        For Each k In 元件().ToList()
            MainCV.Children.Remove(k.Value)
        Next
        表格组.Clear() : 笔顺组.Clear() : 图元组.Clear() : 矢图组.Clear() : 图片组.Clear() : 文本组.Clear() : 模块组.Clear()
    End Sub
    Public Sub 删除控件(编号 As Long, 类型 As 模板.控件类型)
        For Each E In 元件(编号)
            MainCV.Children.Remove(E)
            表格组.Remove(TryCast(E, ED_LIP)) : 笔顺组.Remove(TryCast(E, ED_BSP)) : 图元组.Remove(TryCast(E, ED_BOX))
            矢图组.Remove(TryCast(E, ED_VEC)) : 图片组.Remove(TryCast(E, ED_IMG)) : 文本组.Remove(TryCast(E, ED_Text)) : 模块组.Remove(TryCast(E, ED_MOK))
        Next
        M.控件库.RemoveAll(Function(x) x.编号 = 编号)
    End Sub

    Public Sub 改名(编号 As Long, 名称 As String)
        M.控件库.Where(Function(x) x.编号 = 编号).ToList().ForEach(Sub(x) x.名称 = 名称)
    End Sub

    ''' <summary>A locked element can no longer be dragged or sized: its frame's 锁定 is set from the entry, its lock button shows it.</summary>
    Public Sub 锁定控件(编号 As Long)
        Dim C = M.控件库.Find(Function(x) x.编号 = 编号)
        If C Is Nothing Then Return
        For Each E As Object In 元件(编号)
            E.锁定 = C.锁定
        Next
    End Sub
    Public Sub 隐藏控件(编号 As Long)
        Dim C = M.控件库.Find(Function(x) x.编号 = 编号)
        If C Is Nothing Then Return
        元件(编号).ForEach(Sub(E) E.Visibility = If(C.隐藏, Visibility.Collapsed, Visibility.Visible))
    End Sub

    ''' <summary>The order of M.控件库 is the drawing order: its entries get Z序 1, 2… and the elements that ZIndex.</summary>
    Private Sub 提取控件(提示 As String)
        For i = 0 To M.控件库.Count - 1
            M.控件库(i).Z序 = i + 1
            For Each E In 元件(M.控件库(i).编号)
                Panel.SetZIndex(E, i + 1)
            Next
        Next
    End Sub
    Private Sub 移位(编号 As Long, 到 As Func(Of Integer, Integer))
        Dim i = M.控件库.FindIndex(Function(x) x.编号 = 编号)
        If i < 0 Then Return
        Dim C = M.控件库(i)
        M.控件库.RemoveAt(i)
        M.控件库.Insert(Math.Max(0, Math.Min(M.控件库.Count, 到(i))), C)
        提取控件("")
    End Sub
    Public Sub 置顶(编号 As Long)
        移位(编号, Function(i) M.控件库.Count)
    End Sub
    Public Sub 置底(编号 As Long)
        移位(编号, Function(i) 0)
    End Sub
    Public Sub 上移(编号 As Long)
        移位(编号, Function(i) i + 1)
    End Sub
    Public Sub 下移(编号 As Long)
        移位(编号, Function(i) i - 1)
    End Sub

    ''' <summary>
    ''' What an element reports after an edit: a deletion takes it off, a reordering moves it, anything
    ''' else stores its data in M.控件库 (adding it when new). The host hears it through 操作.
    ''' </summary>
    Public Sub 控件更新(指令 As 模板.操作类型, C As 模板.控件)
        Select Case 指令
            Case 模板.操作类型.删除
                删除控件(C.编号, C.类型)
            Case 模板.操作类型.置顶 : 置顶(C.编号)
            Case 模板.操作类型.置底 : 置底(C.编号)
            Case 模板.操作类型.上层 : 上移(C.编号)
            Case 模板.操作类型.下层 : 下移(C.编号)
            Case Else
                Dim i = M.控件库.FindIndex(Function(x) x.编号 = C.编号)
                If i >= 0 Then M.控件库(i).数据 = C.数据 Else M.控件库.Add(C)
                ' The frame's unlock comes as 解锁; its entry is unlocked as its lock is stored (接收指令).
                If 指令 = 模板.操作类型.解锁 AndAlso i >= 0 Then M.控件库(i).锁定 = False
        End Select
        RaiseEvent 操作(指令, C)
    End Sub

    ''' <summary>Reports every selected element's stored data to the host again.</summary>
    Public Sub 更新属性()
        M.控件库.Where(Function(x) 已选(x.编号)).ToList().ForEach(Sub(x) RaiseEvent 操作(模板.操作类型.属性, x))
    End Sub

    Private Function 已选(编号 As Long) As Boolean
        Return 选择组.Split(","c).Contains(编号.ToString())
    End Function
    Public Sub 取消选择()
        选择组 = ""
        取消多选()
    End Sub
    Public Sub 选择整行(编号 As Long)
        表格组.ForEach(Sub(x) x.LIP.选择整行(编号))
    End Sub
    Public Sub 选择整列(编号 As Long)
        表格组.ForEach(Sub(x) x.LIP.选择整列(编号))
    End Sub

#Region "对齐"
    Private Function 选中元件() As List(Of FrameworkElement)
        Return 元件().Where(Function(k) 已选(k.Key)).Select(Function(k) k.Value).ToList()
    End Function
    ''' <summary>Moves E to X, Y (NaN keeps that coordinate) and writes the place into its 控件.</summary>
    Private Sub 放到(E As FrameworkElement, X As Double, Y As Double)
        If Not 原位.ContainsKey(E) Then 原位(E) = New Point(Canvas.GetLeft(E), Canvas.GetTop(E))
        If Not Double.IsNaN(X) Then Canvas.SetLeft(E, X)
        If Not Double.IsNaN(Y) Then Canvas.SetTop(E, Y)
        写坐标(E)
    End Sub
    Private Sub 写坐标(E As FrameworkElement)
        Dim k = 元件().First(Function(x) x.Value Is E)
        Dim C = M.控件库.Find(Function(x) x.编号 = k.Key)
        If C Is Nothing Then Return
        Dim P As New Point(Canvas.GetLeft(E), Canvas.GetTop(E))
        Dim J = JObject.Parse(C.数据)
        J("坐标") = JToken.FromObject(P)
        C.数据 = J.ToString(Formatting.None)
        C.坐标 = P
        RaiseEvent 操作(模板.操作类型.坐标, C)
    End Sub
    Private Sub 对齐(取 As Func(Of FrameworkElement, Double), 合 As Func(Of IEnumerable(Of Double), Double), 水平 As Boolean)
        Dim L = 选中元件()
        If L.Count < 2 Then Return
        Dim V = 合(L.Select(取))
        For Each E In L
            Dim 偏 = V - 取(E)
            If 水平 Then 放到(E, Canvas.GetLeft(E) + 偏, Double.NaN) Else 放到(E, Double.NaN, Canvas.GetTop(E) + 偏)
        Next
    End Sub
    Public Sub 左对齐()
        对齐(Function(E) Canvas.GetLeft(E), Function(v) v.Min(), True)
    End Sub
    Public Sub 右对齐()
        对齐(Function(E) Canvas.GetLeft(E) + E.ActualWidth, Function(v) v.Max(), True)
    End Sub
    Public Sub 居中对齐()
        对齐(Function(E) Canvas.GetLeft(E) + E.ActualWidth / 2, Function(v) v.Average(), True)
    End Sub
    Public Sub 上对齐()
        对齐(Function(E) Canvas.GetTop(E), Function(v) v.Min(), False)
    End Sub
    Public Sub 下对齐()
        对齐(Function(E) Canvas.GetTop(E) + E.ActualHeight, Function(v) v.Max(), False)
    End Sub
    Public Sub 中间对齐()
        对齐(Function(E) Canvas.GetTop(E) + E.ActualHeight / 2, Function(v) v.Average(), False)
    End Sub
    ''' <summary>Spreads the selected elements so the gaps between them are equal, the outer two staying put.</summary>
    Private Sub 等距(水平 As Boolean)
        Dim L = 选中元件().OrderBy(Function(E) If(水平, Canvas.GetLeft(E), Canvas.GetTop(E))).ToList()
        If L.Count < 3 Then Return
        Dim 起 = If(水平, Canvas.GetLeft(L.First), Canvas.GetTop(L.First))
        Dim 止 = If(水平, Canvas.GetLeft(L.Last) + L.Last.ActualWidth, Canvas.GetTop(L.Last) + L.Last.ActualHeight)
        Dim 总 = L.Sum(Function(E) If(水平, E.ActualWidth, E.ActualHeight))
        Dim 隙 = (止 - 起 - 总) / (L.Count - 1)
        For Each E In L
            If 水平 Then 放到(E, 起, Double.NaN) Else 放到(E, Double.NaN, 起)
            起 += If(水平, E.ActualWidth, E.ActualHeight) + 隙
        Next
    End Sub
    Public Sub 水平等距()
        等距(True)
    End Sub
    Public Sub 垂直等距()
        等距(False)
    End Sub
    ''' <summary>Puts the elements moved by the aligning back where they were (both ways, across only, or down only).</summary>
    Private Sub 还原(横 As Boolean, 纵 As Boolean)
        For Each p In 原位.ToList()
            If 横 Then Canvas.SetLeft(p.Key, p.Value.X)
            If 纵 Then Canvas.SetTop(p.Key, p.Value.Y)
            If 元件().Any(Function(x) x.Value Is p.Key) Then 写坐标(p.Key)
        Next
        If 横 AndAlso 纵 Then 原位.Clear()
    End Sub
    Public Sub 间距还原()
        还原(True, True)
    End Sub
    Public Sub 横向还原()
        还原(True, False)
    End Sub
    Public Sub 纵向还原()
        还原(False, True)
    End Sub
#End Region

#Region "模块"
    ''' <summary>Starts an empty module: a new 模板 and an empty canvas.</summary>
    Public Sub 新建模块()
        M = New 模板
        删除控件()
    End Sub
    ''' <summary>Opens a saved module (its JSON) for editing: its 参 becomes the page's and its layout is drawn.</summary>
    Public Sub 编辑模块(数据 As String)
        Dim A As 模块 = JsonConvert.DeserializeObject(Of 模块)(数据)
        参 = A.参
        M = New 模板
        M.控件库.Add(New 模板.控件 With {.类型 = 模板.控件类型.模组, .编号 = A.编号, .数据 = 数据, .Z序 = 1})
        加载控件("编辑模块")
    End Sub
    ''' <summary>Adds a placed module to the page as one 模组 element: 数据 is the page view's 模件, whose 数据
    ''' is the module's JSON and whose 坐标 is where it was dropped.</summary>
    Public Sub 添加模块(数据 As String)
        Dim W = JObject.Parse(数据)
        Dim A As 模块 = JsonConvert.DeserializeObject(Of 模块)(CStr(W("数据")))
        A.坐标 = W("坐标").ToObject(Of Point)()
        A.参.坐标 = A.坐标
        数据 = JsonConvert.SerializeObject(A)
        M.控件库.Add(New 模板.控件 With {.类型 = 模板.控件类型.模组, .编号 = A.编号, .数据 = 数据, .Z序 = M.控件库.Count + 1})
        加载控件("添加模块")
    End Sub
    ''' <summary>Stores a cell in the 写段 element of the same 编号, adding it when missing.</summary>
    Public Sub 单元入模组(D As 模板.单元)
        Dim i = M.控件库.FindIndex(Function(x) x.编号 = D.编号)
        Dim C As New 模板.控件 With {.类型 = 模板.控件类型.写段, .编号 = D.编号, .数据 = JsonConvert.SerializeObject(D), .Z序 = M.控件库.Count + 1}
        If i >= 0 Then M.控件库(i).数据 = C.数据 Else M.控件库.Add(C)
    End Sub
    ''' <summary>Writes the page as a picture: Jpg gives JPEG, anything else PNG.</summary>
    Public Sub SaveMade(p As String, Optional typ As 文件.后缀类型 = 文件.后缀类型.Png, Optional 模板 As Boolean = True)
        Dim G As New Grid With {.Width = ActualWidth, .Height = ActualHeight, .Background = Brushes.White}
        Dim B As New VisualBrush(MainCV)
        G.Children.Add(New Border With {.Background = B})
        G.Measure(New Size(G.Width, G.Height))
        G.Arrange(New Rect(0, 0, G.Width, G.Height))
        If typ = 文件.后缀类型.Jpg Then
            Call New GridToBmp().RenderVisaulToJpeg(p, G, 96)
        Else
            Call New GridToBmp().RenderVisaulToBitmap(p, G, 96)
        End If
    End Sub
#End Region
End Class
