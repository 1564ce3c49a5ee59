Imports System.Windows
Imports System.Windows.Controls
Imports CyvoTo

''' <summary>
''' The page as rows ("Rows"): XYN.Height rows of XYN.Width cells, each L.内行 cells high, one under
''' the other with 行距 between. What a row shows follows L.重复: 单行 gives each row one character of
''' the text, 循环 and 整篇 give every row the whole text from its start, and otherwise the text runs on
''' from cell to cell and row to row. Pnum is the page counted from 1.
''' </summary>
Public Class RowsBox
    Inherits BoxBase

    Public Property CLI As New CardLI
    Public Property 分页 As New 模板.分页
    Public Property 基组 As New List(Of 模板.基本)
    Public Property 特殊 As Boolean = False
    Public Property 行列 As Size
    Public Property 组合 As New List(Of 模板.单元选项)
    Public Property 部首 As Boolean = False
    Public Property 父尺寸 As Size
    Public Event ReAction(Act As String, msg As String)

    Public Sub New()
        MyBase.New(New StackPanel)
    End Sub

    Public Property Pnum As Integer
        Get
            Return 页序 + 1
        End Get
        Set(value As Integer)
            页序 = value - 1
            分页.当前 = value
        End Set
    End Property

    Private ReadOnly Property 格数 As Integer
        Get
            Return Math.Max(L.列数, 1) * Math.Max(L.内行, 1)
        End Get
    End Property

    Protected Overrides Function 块数() As Integer
        Return Math.Max(L.行数, 0)
    End Function

    Protected Overrides Function 页数() As Integer
        Dim n = L.音画.Count, 每页 As Integer
        Select Case L.重复
            Case 模板.重复类型.循环, 模板.重复类型.整篇 : 每页 = Math.Max(n, 1)
            Case 模板.重复类型.单行 : 每页 = Math.Max(块数(), 1)
            Case Else : 每页 = Math.Max(块数() * 格数, 1)
        End Select
        分页.总页 = Math.Max(1, CInt(Math.Ceiling(n / 每页)))
        Return 分页.总页
    End Function

    Protected Overrides Function 块卡(k As Integer, 行 As 模板.行) As List(Of Card)
        行.列数 = Math.Max(L.列数, 1)
        行.行数 = Math.Max(L.内行, 1)
        行.首行 = k = 0 OrElse L.行距 <> 0
        块(k).Margin = New Thickness(0, 0, 0, L.行距)
        Select Case L.重复
            Case 模板.重复类型.循环, 模板.重复类型.整篇
                Return L.音画
            Case 模板.重复类型.单行
                Return 重复卡(卡(页序 * 块数() + k), 格数)
            Case Else
                Dim 起 = (页序 * 块数() + k) * 格数
                Return Enumerable.Range(起, 格数).Select(Function(i) 卡(i)).ToList()
        End Select
    End Function

    ''' <summary>The page's rows are filled again; 打印 is the print run.</summary>
    Public Sub SetEli(Optional 打印 As Boolean = False)
        填充()
    End Sub

    ''' <summary>After the text changed at 位置 the page's cards (CLI) are taken again and the rows refilled.</summary>
    Public Sub 新赋值(位置 As Integer)
        If CLI IsNot Nothing AndAlso CLI.LI.Count > 0 Then L.音画 = CLI.LI
        填充()
    End Sub
End Class
