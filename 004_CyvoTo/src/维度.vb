' Provides small coordinate and size types, a parser that reads two numbers from text, and several
' loop classes that pace work with Thread.Sleep and report each tick through events. The loop
' classes block whichever thread calls them, and their event handlers run on that same thread.
' Flags such as 运行, 暂停, 中断 and 延长 are polled inside the loops, so another thread has to change
' them to steer a loop that is already running.
Namespace CyvoTo
Public Class 维度
    Public Shared Function 转二维(S As String) As 二维
        ' The "|" and full-width comma separators are first turned into plain commas, and three
        ' commas are appended so that short input still yields fields 0 and 1 after the split. For
        ' example, "3|4" becomes "3,4,,," before the 替换 helpers run, and X and Y are read from the
        ' first two fields.
        Dim inils = Split(替换.连续逗号(替换.连续空格((S + ",,,").Replace("|", ",").Replace("，", ","))), ",")
        Return New 二维 With {.X = 替换.转浮点(inils(0)), .Y = 替换.转浮点(inils(1))}
    End Function
    ''' <summary>
    ''' Despite the name, each side takes the larger value, so 小尺寸 acts as a lower bound: (50,200)
    ''' against (100,100) gives (100,200).
    ''' </summary>
    Public Shared Function 最小尺寸(现尺寸 As System.Windows.Size, 小尺寸 As System.Windows.Size) As System.Windows.Size
        Return New Windows.Size(Math.Max(现尺寸.Width, 小尺寸.Width), Math.Max(现尺寸.Height, 小尺寸.Height))
    End Function

    Public Class 二
        Public Property 宽度 As Single = 0
        Public Property 高度 As Single = 0
        Public Sub New(宽 As Single, 高 As Single)
            宽度 = 宽
            高度 = 高
        End Sub
        Public Overrides Function ToString() As String
            Return 宽度.ToString() & "," & 高度.ToString()
        End Function
    End Class
    Public Class 二维
        ''' <summary>
        ''' The parameterless constructor keeps X and Y at 0, which lets 转二维 fill them with an
        ''' object initializer.
        ''' </summary>
        Public Sub New()
        End Sub

        Public Sub New(_x As Single, _y As Single)
            X = _x
            Y = _y
        End Sub

        Public Property X As Single = 0
        Public Property Y As Single = 0
    End Class
    Public Class 三维
        Public Property X As Single = 0
        Public Property Y As Single = 0
        Public Property Z As Single = 0
        Public Sub New(_X As Single, _Y As Single, _Z As Single)
            X = _X
            Y = _Y
            Z = _Z
        End Sub
        ''' <summary>
        ''' Any coordinate a constructor does not set keeps its default of 0.
        ''' </summary>
        Public Sub New(_x As Single, _y As Single)
            X = _x
            Y = _y
        End Sub
        Public Sub New(_Z As Single)
            Z = _Z
        End Sub


        Public Overrides Function ToString() As String
            Return "X:" & X & ",Y:" & Y & ",Z:" & Z
        End Function
    End Class
    Public Class 四维
        Public Property X As Single = 0
        Public Property Y As Single = 0
        Public Property Z As Single = 0
        Public Property T As Single = 0
    End Class
    Public Class 五维
        Public Property X As Single = 0
        Public Property Y As Single = 0
        Public Property Z As Single = 0
        Public Property T As Single = 0
        Public Property W As Single = 0
    End Class
    Public Class 尺寸
        ''' <summary>
        ''' Subtracts 数 from both sides and clamps each at 0, so (10,5) minus 8 gives (2,0); a
        ''' negative 数 enlarges the size instead.
        ''' </summary>
        Public Shared Function 减(尺寸 As System.Windows.Size, 数 As Integer) As System.Windows.Size
            Return New System.Windows.Size(Math.Max(尺寸.Width - 数, 0), Math.Max(尺寸.Height - 数, 0))
        End Function
    End Class


End Class

Public Class SelectStr
    Public Property Index As Integer = 0
    Public Property Length As Integer = 0
    Public Property SelectCon As String = ""

    Public Sub ReView()
        Index = 0
        Length = 0
        SelectCon = ""
    End Sub
    ''' <summary>
    ''' Joins the three fields with colons, for example "3:5:abc".
    ''' </summary>
    Public Function ToStr()
        Return Index & ":" & Length & ":" & SelectCon
    End Function
End Class
Public Class KeyVal
    Public Property key As Integer = -1
    Public Property Val As String = ""
End Class
Public Class Tcon
    Public Property Li As List(Of Com) = New List(Of Com)
    Public Class Com
        Public Property Action As String = ""
        Public Property Id As List(Of Integer) = New List(Of Integer)
        Public Property Con As String = ""
    End Class
End Class

Public Class Sleep
    Public Property 次数 As Integer = 35
    Public Property 休眠 As Integer = 100
    Public Property 原点 As Integer = 0
    Public Property 基数 As Integer = 0
    Public Property 间隔 As List(Of Integer) = New List(Of Integer)
    Public Property 任务 As Integer = -1
    Public Property 运行 As Boolean = True
    Public Property 暂停 As Boolean = False
    Public Sub New()
    End Sub
    Public Sub New(ByVal 次 As Integer, ByVal 隔 As Integer)
        次数 = 次
        休眠 = 隔
    End Sub

    Public Event ReB(b As Integer)    '传回运行序号
    Public Event 返回步进(ByVal 标签 As Integer, ByVal 步骤 As Integer)

    Public Sub run()
        ' Both ends are inclusive, so the default 次数 of 35 raises 36 ticks, numbered 0 to 35, and
        ' ReB(-1) then marks the end.
        For II As Integer = 0 To 次数
            System.Threading.Thread.Sleep(休眠)
            RaiseEvent ReB(II)
        Next
        RaiseEvent ReB(-1)
    End Sub
    ''' <summary>
    ''' Each outer step walks the whole 间隔 list, raising (step, j+基数) and then sleeping 间隔(j). With
    ''' 原点=2, 次数=1, 间隔={100,200} and 基数=0, the events are (2,0),(2,1),(3,0),(3,1), followed by
    ''' (任务,任务). An empty 间隔 list produces only that final event.
    ''' </summary>
    Public Sub 步进()
        Dim jj As Integer = 0 + 原点
        For II As Integer = jj To 次数 + 原点
            For j As Integer = 0 To 间隔.Count - 1
                RaiseEvent 返回步进(II, j + 基数)
                System.Threading.Thread.Sleep(间隔(j))
            Next
        Next
        RaiseEvent 返回步进(任务, 任务)
    End Sub
    Public Sub One()
        System.Threading.Thread.Sleep(休眠)
        RaiseEvent ReB(1)
    End Sub
    Public Sub Once()
        System.Threading.Thread.Sleep(休眠)
        RaiseEvent ReB(次数)
    End Sub
    ''' <summary>
    ''' Loops until 运行 is cleared. While 暂停 is set, ticks are skipped but the loop keeps sleeping.
    ''' </summary>
    Public Sub [While]()
        While 运行
            If Not 暂停 Then RaiseEvent ReB(0)
            System.Threading.Thread.Sleep(休眠)
        End While
    End Sub
End Class
Public Class 打印休眠

    Public Enum 任务类型
        生成图片 = 0
        生成印刷 = 1
        生成文档 = 2
        打印预览 = 3
        直接打印 = 4
    End Enum
    Public Enum 操作状态
        翻页 = 0
        存PDF = 1
        存内存 = 2
        存TIFF = 3
        存图片 = 4
        合成PDF = 5
        打印 = 6
        完成 = 7
    End Enum

    Public Property 任务 As 任务类型 = 任务类型.生成图片
    Public Property 总页 As Integer = 0
    Public Property 页码 As Integer = 0
    Public Property 中断 As Boolean = False
    Private 中断间隔 As Integer = 100

    Public Property 翻页间隔 As Integer = 100
    Public Property 保存间隔 As Integer = 200
    Public Property 重复刷新 As Integer = 0
    Public Property 分辨率 As Integer = 72
    Public Event 返回任务(P As Integer, D As Integer, R As 操作状态)

    Public Sub 运行()
        ' Both ends are inclusive, and 重复刷新 = 0 still sends one page-turn per page. 打印预览 gets no
        ' save step and no closing event.
        For I As Integer = 页码 To 总页
            ' With 页码=1, 总页=3 and 重复刷新=1, each page gets two page-turn events and one save event,
            ' for six turns and three saves in total.
            For II As Integer = 0 To 重复刷新
                RaiseEvent 返回任务(I, 分辨率, 操作状态.翻页)
                System.Threading.Thread.Sleep(翻页间隔)
            Next
            ' Holds each page between its page-turn and its save step for as long as 中断 stays set,
            ' checking every 中断间隔 ms.
            While 中断
                System.Threading.Thread.Sleep(中断间隔)
            End While

            Select Case 任务
                Case 任务类型.生成图片 : RaiseEvent 返回任务(I, 分辨率, 操作状态.存图片)
                Case 任务类型.生成印刷 : RaiseEvent 返回任务(I, 分辨率, 操作状态.存TIFF)
                Case 任务类型.生成文档 : RaiseEvent 返回任务(I, 分辨率, 操作状态.存PDF)
                Case 任务类型.直接打印 : RaiseEvent 返回任务(I, 分辨率, 操作状态.存内存)
            End Select
            System.Threading.Thread.Sleep(保存间隔)
        Next
        ' The closing event always carries page 0, and its state depends on the task: 完成 for image
        ' or TIFF output, 合成PDF for documents, and 打印 for direct printing.
        Select Case 任务
            Case 任务类型.生成图片, 任务类型.生成印刷 : RaiseEvent 返回任务(0, 分辨率, 操作状态.完成)
            Case 任务类型.生成文档 : RaiseEvent 返回任务(0, 分辨率, 操作状态.合成PDF)
            Case 任务类型.直接打印 : RaiseEvent 返回任务(0, 分辨率, 操作状态.打印)
        End Select
    End Sub
End Class
Public Class 延迟
    Public Property 时长 As Integer = 300
    Public Enum 执行状态
        执行中
        未执行
        暂停中
    End Enum
    Public Property 状态 As 执行状态 = 执行状态.未执行
    Public Property 延长 As Boolean = False
    Public Event 结束()
    Private 已运行 As Integer = 0
    ''' <summary>
    ''' The loop never exits. Each 100 ms tick adds 100 to 已运行, and 结束 fires only when the total
    ''' equals 时长 exactly, so 时长 must be a multiple of 100 for it to ever fire. The default of 300
    ''' fires after three ticks.
    ''' </summary>
    Public Sub 开始()
        While True
            System.Threading.Thread.Sleep(100)
            ' Setting 延长 restarts the count on the next tick, so 结束 fires about 时长 ms after that
            ' tick.
            If 延长 Then
                已运行 = 0
                延长 = False
            End If
            已运行 += 100
            If 已运行 = 时长 Then
                RaiseEvent 结束()
            End If
        End While
    End Sub
    ''' <summary>
    ''' Maps 状态 to a duration: 执行中 uses 时长, 暂停中 uses 20000, and 未执行 uses 1000000.
    ''' </summary>
    Private Function 获取时长() As Integer
        Dim ti = 时长
        Select Case 状态
            Case 执行状态.执行中 : ti = 时长
            Case 执行状态.暂停中 : ti = 20000
            Case 执行状态.未执行 : ti = 1000000
        End Select
        Return ti
    End Function
End Class

Public Class 多线程
    Public Property 次数 As Integer = 0
    Public Property 休眠 As Integer = 50
    Public Event 返回序号(II As Integer)
    Public Sub run()
        ' The range is inclusive, and the sleep follows each event, so the default 次数 of 0 still
        ' raises exactly one event.
        For II As Integer = 0 To 次数
            RaiseEvent 返回序号(II)
            System.Threading.Thread.Sleep(休眠)
        Next
    End Sub
End Class
End Namespace
