' Lays out two rows, one above the other, derived from a shared template row L, and passes each
' change on to the children L1 and L2. Setlen must run first: it builds 行1 and 行2 from L and sizes
' the control. SetC, SetT and SetBD then push content, text style and borders into those same two
' rows. Events from the children are raised again with a row number attached.
Imports System.Windows
Imports System.Windows.Controls

Public Class Cp_009
    Dim _特殊格 As New List(Of 模板.特格)
    Public Property 特殊格() As List(Of 模板.特格)
        Get
            Return _特殊格
        End Get
        Set(ByVal value As List(Of 模板.特格))
            _特殊格 = value
        End Set
    End Property
    ''' <summary>
    ''' Template row whose 列数, 行数 and 尺寸 decide the control's size; Setlen copies 特殊格 into it before
    ''' deriving the rows.
    ''' </summary>
    Dim _L As New 模板.行 With {.底格 = New DLineS With {.Name = "DL_HENGZHONGXIAN_GE"}, .列数 = 16, .行数 = 3, .尺寸 = New Size(46, 46), .首行 = True, .使用背景 = 模板.背景样式.奇列, .边框 = New Thickness(1, 1, 1, 0)}
    Public Property L() As 模板.行
        Get
            Return _L
        End Get
        Set(ByVal value As 模板.行)
            _L = value
        End Set
    End Property
    ''' <summary>
    ''' Same settings as L; Setlen replaces both 行1 and 行2 with rows made by 模板.新行 from L.
    ''' </summary>
    Dim _行1 As 模板.行 = New 模板.行 With {.底格 = New DLineS With {.Name = "DL_HENGZHONGXIAN_GE"}, .列数 = 16, .行数 = 3, .尺寸 = New Size(46, 46), .首行 = True, .使用背景 = 模板.背景样式.奇列, .边框 = New Thickness(1, 1, 1, 0)}
    Public Property 行1() As 模板.行
        Get
            Return _行1
        End Get
        Set(ByVal value As 模板.行)
            _行1 = value
        End Set
    End Property
    Dim _行2 As 模板.行 = New 模板.行 With {.底格 = New DLineS With {.Name = "DL_HENGZHONGXIAN_GE"}, .列数 = 16, .行数 = 3, .尺寸 = New Size(46, 46), .首行 = True, .使用背景 = 模板.背景样式.奇列, .边框 = New Thickness(1, 1, 1, 0)}
    Public Property 行2() As 模板.行
        Get
            Return _行2
        End Get
        Set(ByVal value As 模板.行)
            _行2 = value
        End Set
    End Property
    Public Sub Setlen()
        L.特殊格 = 特殊格
        行1 = 模板.新行(L, 0)
        行2 = 模板.新行(L, 0)
        行2.Id = L.Id + 1
        L1.L = 行1
        L1.AddLen(False, "")
        L1.SetBD("")
        L2.L = 行2
        L2.AddLen(False, "")
        ' With the defaults, the width is 16 × 46 = 736 and the height is 3 × 46 × 2 rows + 32 =
        ' 308; the second row's Id was set to L.Id + 1 above.
        Me.Width = L.列数 * L.尺寸.Width
        Me.Height = L.行数 * L.尺寸.Height * 2 + 32
    End Sub

    Public Sub SetC()
        Try
            ' Both first 音画 entries are read before any row changes, so a failure there leaves
            ' both rows as they were; any exception is swallowed silently.
            Dim C1 = 行1.音画(0)
            Dim C2 = 行2.音画(0)
            行1.附加.Add(New 模板.附加内容 With {.标号 = 32, .内容 = C1.词组()})
            行2.附加.Add(New 模板.附加内容 With {.标号 = 32, .内容 = C2.词组()})
            L1.L.内容 = C1.汉字
            L1.SetC("")
            L2.L.内容 = C2.汉字
            L2.SetC("")
        Catch ex As Exception
        End Try
    End Sub

    Public Sub SetT()
        L1.L = 行1
        L1.SetT("")
        L2.L = 行2
        L2.SetT("")
    End Sub

    Public Sub SetBD()
        L1.L = 行1
        L1.SetDI()
        L1.SetBD("")
        L2.L = 行2
        L2.SetDI()
        L2.SetBD("")
    End Sub


    Public Event 返回指令(ByVal 指令 As 模板.单元事件, ByVal 编号 As 模板.事件内容)
    Private Sub L1_返回指令(指令 As 模板.单元事件, 内容 As 模板.事件内容)
        RaiseEvent 返回指令(指令, New 模板.事件内容(行1.编号))
    End Sub

    Private Sub L2_返回指令(指令 As 模板.单元事件, 内容 As 模板.事件内容)
        ' The second row is reported as the first row's 编号 plus one; the incoming 内容 is not used.
        RaiseEvent 返回指令(指令, New 模板.事件内容(行1.编号 + 1))
    End Sub


    Public Sub 取消多选()
        L1.取消多选()
        L2.取消多选()
    End Sub
    Public Sub 选择整列(ByVal 列 As Integer)
        L1.选择整列(列, False)
        L2.选择整列(列, False)
    End Sub

End Class
