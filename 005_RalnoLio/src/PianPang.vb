' Flushes pending WPF dispatcher work on the current thread and holds default settings for laying
' out glyph grids. To flush, the code queues a Background-priority callback and then pushes a
' nested dispatcher frame; once the callback runs it clears the frame's Continue flag, so
' PushFrame returns after queued higher-priority items have run. The instance method DoEvents also
' raises ReEv before it flushes, while 执行 is the shared form. The other classes are property bags
' with defaults. FixClass also turns comma-separated text into a string list.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Threading
Imports CyvoTo
Imports CyvoTo.js
Imports System.Text.STR

Public Class DoEvents
    Public Event ReEv(ByVal 提示 As Boolean)
    ''' <summary>
    ''' ReEv handlers run before the pump and outside the Try, so their exceptions reach the caller,
    ''' while errors from the pump itself are swallowed.
    ''' </summary>
    Public Shadows Sub DoEvents(Optional 提示 As Boolean = True)
        RaiseEvent ReEv(提示)
        Try
            Dim frame = New DispatcherFrame()
            ' Background is below input and render priority, so those queued items are handled
            ' inside the nested frame before ExitFrames ends it.
            Dispatcher.CurrentDispatcher.BeginInvoke(DispatcherPriority.Background, New DispatcherOperationCallback(AddressOf ExitFrames), frame)
            ' Blocks here, running a nested message loop until the frame's Continue becomes False.
            Dispatcher.PushFrame(frame)
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Same pump as DoEvents without raising ReEv, usable without an instance.
    ''' </summary>
    Public Shared Sub 执行()
        Try
            Dim frame = New DispatcherFrame()
            Dispatcher.CurrentDispatcher.BeginInvoke(DispatcherPriority.Background, New DispatcherOperationCallback(AddressOf 结束), frame)
            Dispatcher.PushFrame(frame)
        Catch ex As Exception
        End Try
    End Sub
    Public Function ExitFrames(f As Object) As Object
        ' Clearing Continue is what makes the pending PushFrame return.
        DirectCast(f, DispatcherFrame).Continue = False
        Return Nothing
    End Function
    Public Shared Function 结束(f As Object) As Object
        ' Shared counterpart of ExitFrames, needed because the shared 执行 has no instance to take
        ' the callback from.
        DirectCast(f, DispatcherFrame).Continue = False
        Return Nothing
    End Function
End Class


Public Class Dige
    Public Property Value As String = ""
    Public Property Border As Thickness = New Thickness(0, 0, 0, 0)
    Public Property Hui As Visibility = Visibility.Visible
    Public Property Mi As Visibility = Visibility.Visible
    Public Property Tian As Visibility = Visibility.Visible
End Class

Public Class OldElogo
    ''' <summary>
    ''' Pack URI pointing at an image compiled into the RalnoLio assembly.
    ''' </summary>
    Public Property Img As String = "/RalnoLio;component/Resources/Elogo.png"
    Public Property Size As Size = New Size(60, 60)
    Public Property Point As New Windows.Point(100, 20)
    Public Property IsShow As Boolean = True
End Class
Public Class FixClass
    Public Property Grid As Grid

    Public Property Column As Integer
    Public Property Row As Integer

    ''' <summary>
    ''' 整格尺寸
    ''' </summary>
    Public Property GridSize As New Size(100, 100)

    ''' <summary>
    ''' 单元格大小
    ''' </summary>
    Public Property CellSize As Size = New Size(60, 60)

    ''' <summary>
    ''' 正文字符
    ''' </summary>
    Public Property CellElist As New List(Of String)


    ''' <summary>
    ''' 空白字符
    ''' </summary>
    Public Property CellHlist As New List(Of String)

    ''' <summary>
    ''' 空白字符
    ''' </summary>
    Public Property ColNull As New List(Of String)

    ''' <summary>
    ''' 是否进米
    ''' </summary>
    Public Property Jinmi As Boolean = False

    Public Property 间距 As Integer = 1  '默认值为1  
    Public Property 定高 As Integer = 0

    ''' <summary>
    ''' 单元格样式
    ''' </summary>
    Public Property CellType As String = "米字格"

    Public Property Move As Integer = 0

    ''' <summary>
    ''' 加入后的元素
    ''' </summary>
    Public Property Pblist As New List(Of Pbox)

    Public Property DWBLI As New List(Of DWB)

    Public Property BDLi As New List(Of Border)
    ''' <summary>
    ''' 实体性字样
    ''' </summary>
    Public Property Shiti As 模板.实心字样 = 模板.实心字样.实心字
    Public Property Foreground As Media.Brush

    ''' <summary>
    ''' 字号
    ''' </summary>
    Public Property FontSize As Double = 45

    ''' <summary>
    ''' 是否转换横笔画
    ''' </summary>
    Public Property HengXie As Boolean = False

    ''' <summary>
    ''' 删除括号
    ''' </summary>
    Public Property KuoHao As Boolean = True

    Public Property IsPath As Boolean = False

    Public Property FontFamily As New Media.FontFamily("KaiTi")

    Public Function Tolist(ByVal S As String) As List(Of String)
        Dim L As New List(Of String)
        ' Empty pieces are dropped, so "a,,b," gives {"a","b"} and a string of only commas gives
        ' an empty list.
        Dim Ztlist() As String = Split(S, ",")
        For i = 0 To UBound(Ztlist)
            If Ztlist(i) <> "" Then
                L.Add(Ztlist(i))
            End If
        Next
        Return L
    End Function
End Class
