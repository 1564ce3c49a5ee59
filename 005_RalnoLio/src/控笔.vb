Public Class 控笔
    Private _宽度 As Single = 1024
    Public Property 宽度 As Single
        Get
            Return _宽度
        End Get
        Set(value As Single)
            _宽度 = value
        End Set
    End Property

    Private _起势 As New 控笔.结构
    Public Property 起势 As 控笔.结构
        Get
            Return _起势
        End Get
        Set(value As 控笔.结构)
            _起势 = value
        End Set
    End Property
    Private _前段 As New 控笔.结构
    Public Property 前段 As 控笔.结构
        Get
            Return _前段
        End Get
        Set(value As 控笔.结构)
            _前段 = value
        End Set
    End Property
    Private _中段 As New 控笔.结构
    Public Property 中段 As 控笔.结构
        Get
            Return _中段
        End Get
        Set(value As 控笔.结构)
            _中段 = value
        End Set
    End Property
    Private _末段 As New 控笔.结构
    Public Property 末段 As 控笔.结构
        Get
            Return _末段
        End Get
        Set(value As 控笔.结构)
            _末段 = value
        End Set
    End Property
    Private _收势 As New 控笔.结构
    Public Property 收势 As 控笔.结构
        Get
            Return _收势
        End Get
        Set(value As 控笔.结构)
            _收势 = value
        End Set
    End Property
    Public Function 数据() As String
        Dim s As String = ""
        If 起势.数据 <> "" Then
        End If
        ' Data that is empty or only whitespace is skipped, so no stray separator text reaches the
        ' output.
        If 前段.数据.Trim <> "" Then
            s &= 前段.数据
        End If

        ' The repeat count is Int((宽度 - 前段.宽度 - 末段.宽度) / 中段.宽度), rounded down: 宽度 3072 with
        ' 1024-wide segments gives (3072-2048)/1024 = 1 copy of 中段, while the all-1024 defaults
        ' give -1, so the loop runs zero times.
        For n As Integer = 0 To CInt(Int((宽度 - 前段.宽度 - 末段.宽度) / 中段.宽度)) - 1
            s &= 中段.数据
        Next
        If 末段.数据.Trim <> "" Then
            s &= 末段.数据
        End If
        Return s
    End Function

    ''' <summary>
    ''' 数据 reads only 宽度 and 数据 from a segment; 高度 and 填充 are carried along but not used there.
    ''' </summary>
    Public Class 结构
        Private _高度 As Single = 1024
        Public Property 高度 As Single
            Get
                Return _高度
            End Get
            Set(ByVal value As Single)
                _高度 = value
            End Set
        End Property
        Private _宽度 As Single = 1024
        Public Property 宽度 As Single
            Get
                Return _宽度
            End Get
            Set(ByVal value As Single)
                _宽度 = value
            End Set
        End Property
        Private _数据 As String = ""
        Public Property 数据 As String
            Get
                Return _数据
            End Get
            Set(ByVal value As String)
                _数据 = value
            End Set
        End Property
        Private _填充 As Boolean = False
        Public Property 填充 As Boolean
            Get
                Return _填充
            End Get
            Set(value As Boolean)
                _填充 = value
            End Set
        End Property

    End Class
End Class

Public Class 控笔库
    ''' <summary>
    ''' K0 keeps every width at 1024, so its 数据 returns only the 前段 text: the count works out to
    ''' (1024-1024-1024)/1024 = -1, and no 中段 copies are added.
    ''' </summary>
    Private K0 As New 控笔 With {.前段 = New 控笔.结构 With {.数据 = "m256 100s-70 0 -120 103"},
                                .中段 = New 控笔.结构 With {.数据 = "s-126 491 -57 627s184 101 273 -70s72 -580 57 -627s-62 -5 -97 70"}}
End Class

Public Class IdRect
    Public Property Id As Long = 0
    Public Property X As Single = 0
    Public Property Y As Single = 0
    Public Property Width As Integer = 0
    Public Property Height As Integer = 0
    ''' <summary>
    ''' These initializers run before the constructor assigns X and Width, so they compute 0; the
    ''' constructor recomputes X1 and Y1, and later changes to X or Width do not update them.
    ''' </summary>
    Public Property X1 As Integer = X + Width
    Public Property Y1 As Integer = Y + Height
    Public Property X0 As Integer = 0
    Public Property Y0 As Integer = 0
    Public Sub New(ByVal _Id As Long, ByVal _X As Single, ByVal _Y As Single, ByVal _Width As Integer, ByVal _Height As Integer)
        Me.Id = _Id
        Me.X = _X
        Me.Y = _Y
        Me.Width = _Width
        Me.Height = _Height
        ' CInt rounds halves to even, so X 1.5 with Width 2 gives X1 = 4, and X 2.5 with Width 0
        ' gives 2.
        Me.X1 = CInt(Me.X + Me.Width)
        Me.Y1 = CInt(Me.Y + Me.Height)
    End Sub

    Public Overrides Function ToString() As String
        ' The output is Id, four spaces, then X,Y,Width,Height; X0, Y0, X1 and Y1 are left out.
        Return Id & "    " & X & "," & Y & "," & Width & "," & Height
    End Function

End Class

Public Class 矩阵排列
    Public Property 行距 As Int32 = 0
    Public Property 列距 As Int32 = 0
    Public Property 横向 As Int32 = 1
    Public Property 纵向 As Int32 = 1
End Class
