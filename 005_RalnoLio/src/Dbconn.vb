' Wraps a local database reached through SqlHelper and turns rows of its Zi, Ci, bu and sd tables
' into Card objects, writing edited card fields back. Lookups feed the 卡库 list, which every loader
' checks by 汉字 before building a card, so the first source to add a character wins. GetLite and
' 全卡库从文件 prefer JSON .ETX files under Lib\DB\ over database rows. Progress reaches callers through
' the ReCA, ReSta and 返回指令 events. Each query overwrites the shared Dt and Di fields, so every
' method reads Dt right after its own query.
Imports CyvoTo
Imports Newtonsoft.Json
Imports System.Threading
Public Class Dbconn
    Dim _Db As DbClass
    Dim Conn As SqlHelper
    ''' <summary>
    ''' Result of the most recent query; each method replaces it, so its rows are valid only until
    ''' the next query in this class.
    ''' </summary>
    Dim Dt As DataTable
    ''' <summary>
    ''' Row count from the most recent ExecuteNonLite call that assigned it; nothing in this class
    ''' reads it back.
    ''' </summary>
    Dim Di As Integer
    Public Sub New()
        Db = New CyvoTo.DbClass With {.Type = 3, .DbName = "rennovex", .DbPath = "Lib"}
        ' The connection is built from Db once here; replacing Db later does not rebuild it, which
        ' is why NewCN exists.
        Conn = New SqlHelper(Db)
    End Sub
    Public Property Db() As DbClass
        Get
            Return _Db
        End Get
        Set(ByVal value As DbClass)
            _Db = value
        End Set
    End Property
    ''' <summary>
    ''' Of the 读取状态 values, this class raises ReCA only with 过程, for a card that gained stroke or
    ''' path data, and 结束, when a read has finished.
    ''' </summary>
    Public Event ReCA(h As Card, 状态 As 读取状态)
    Public Event ReSta(s As String)
    Public Event 返回指令(指令 As 模板.单元事件, 编号 As 模板.事件内容)
    Public Enum 读取状态
        开始 = 0
        过程 = 1
        结束 = 2
        初始化 = 3
    End Enum
    ''' <summary>
    ''' Default card for the H-based methods (GetYin, SetYin, UpGou, UpJu, UpOt, G_ReCH), which act
    ''' on whatever card H holds when called.
    ''' </summary>
    Dim _H As Card = New Card With {.汉字 = "穷"}
    Dim _Cli As New CardLI
    ''' <summary>
    ''' Decides in GetCard whether stroke data is kept for every character (笔顺) or only for those
    ''' 数据.汉字.常用字 accepts.
    ''' </summary>
    Dim _Ver As 软件版本 = 软件版本.内容
    Public Property H() As Card
        Get
            Return _H
        End Get
        Set(ByVal value As Card)
            _H = value
        End Set
    End Property
    Public Property Cli() As CardLI
        Get
            Return _Cli
        End Get
        Set(ByVal value As CardLI)
            _Cli = value
        End Set
    End Property
    Public Property Ver() As 软件版本
        Get
            Return _Ver
        End Get
        Set(ByVal value As 软件版本)
            _Ver = value
        End Set
    End Property
    ''' <summary>
    ''' Call after assigning a new Db so that later queries use it.
    ''' </summary>
    Public Sub NewCN()
        Conn = New SqlHelper(Db)
    End Sub
    ''' <summary>
    ''' Fills every card in Cli in place: each card takes the list's 词长 and 词数 and loses its old 音库.
    ''' Blank entries are left alone, entries 数据.正则.汉字 rejects get their own text as 读音, and the
    ''' rest are loaded by GetCard. The completion events follow the loop, so any exception,
    ''' including one from Cli.Item(0), is logged to Tlog and skips them.
    ''' </summary>
    Public Sub GetCli()
        Try
            For n As Integer = 0 To Cli.Count - 1
                Dim ct = Cli.Item(n)
                ct.词长 = Cli.词长 : ct.词数 = Cli.词数
                ct.音库.Clear()
                If 替换.删除空格(ct.汉字) <> "" Then
                    If 数据.正则.汉字(ct.汉字) = True Then
                        Call GetCard(ct)
                    Else
                        ct.读音 = ct.汉字
                    End If
                End If
            Next
            RaiseEvent ReCA(Cli.Item(0), 读取状态.结束)
            RaiseEvent 返回指令(模板.单元事件.读取完毕, New 模板.事件内容(Cli.Count))
        Catch ex As Exception
            Tlog.WriteLine(ex.ToString)
        End Try
    End Sub
    Dim _散径 As Integer = 16
    Public Property 散径() As Integer
        Get
            Return _散径
        End Get
        Set(ByVal value As Integer)
            _散径 = value
        End Set
    End Property
    ''' <summary>
    ''' Upsert on the sd table: looks up key, then updates val on an existing row or inserts a new
    ''' one. 区块入库 does the same for the kuai column.
    ''' </summary>
    Public Sub 散点入库(key As String, val As String)
        Dim sql As String = "select * from sd where key='" & 转义(key) & "'"
        Dt = Conn.ExecuteLite(sql, CommandType.Text)
        If Dt.Rows.Count > 0 Then
            sql = "update sd set val='" & 转义(val) & "' where key='" & 转义(key) & "'"
            Conn.ExecuteNonLite(sql, CommandType.Text)
        Else
            sql = "insert into sd(key,val) values('" & 转义(key) & "','" & 转义(val) & "')"
            Conn.ExecuteNonLite(sql, CommandType.Text)
        End If
    End Sub
    Public Sub 区块入库(key As String, val As String)
        Dim sql As String = "select * from sd where key='" & 转义(key) & "'"
        Dt = Conn.ExecuteLite(sql, CommandType.Text)
        If Dt.Rows.Count > 0 Then
            sql = "update sd set kuai='" & 转义(val) & "' where key='" & 转义(key) & "'"
            Conn.ExecuteNonLite(sql, CommandType.Text)
        Else
            sql = "insert into sd(key,kuai) values('" & 转义(key) & "','" & 转义(val) & "')"
            Conn.ExecuteNonLite(sql, CommandType.Text)
        End If
    End Sub
    ''' <summary>
    ''' Returns the kuai column of the first row for key, or "" when there is no row or the column
    ''' is null.
    ''' </summary>
    Public Function 区块提取(key As String) As String
        Dim val As String = ""
        Dim sql As String = "select * from sd where key='" & 转义(key) & "'"
        Dt = Conn.ExecuteLite(sql, CommandType.Text)
        If Dt.Rows.Count > 0 Then
            Dim t As Object = Dt.Rows(0)("kuai")
            val = IIf(t Is Nothing OrElse IsDBNull(t), "", t)
        End If
        Return val
    End Function
    ''' <summary>
    ''' Reloads H's readings from Zi.Yin, which holds readings joined by "|": "a|b" makes 读音 "a" and
    ''' 音库 [a, b]. When no row matches, H is left unchanged, but ReCA still fires with 结束.
    ''' </summary>
    Public Sub GetYin()
        RaiseEvent ReSta("正在获取" + H.汉字 + "拼音数据")
        Dim sql As String = "select Yin from Zi where Zi='" + 转义(H.汉字) + "'"
        Dt = Conn.ExecuteLite(sql, CommandType.Text)
        If Dt.Rows.Count > 0 Then
            Dim yin = Split(Dt.Rows(0).Item(0), "|")
            H.读音 = yin(0)
            H.音库.Clear()
            For n = 0 To UBound(yin)
                H.音库.Add(yin(n))
            Next
        End If
        RaiseEvent ReCA(H, 读取状态.结束)
    End Sub
    Public Sub SetYin(y As String)
        Dim sql As String = "update Zi set Yin='" + 转义(y) + "' where Zi='" + 转义(H.汉字) + "'"
        ' The update is sent through ExecuteLite and its result is discarded.
        Conn.ExecuteLite(sql, CommandType.Text)
    End Sub
    ''' <summary>
    ''' Loads one card in place from its Zi row, after setting its 手写.矢量 from 寻址.手写.详情. Readings are
    ''' appended to 音库, which GetCli has already cleared. Gou is kept as stored, whereas the other
    ''' loaders strip the text 结构 from it.
    ''' </summary>
    Private Sub GetCard(C As Card)
        C.手写.矢量 = 寻址.手写.详情(C.手写.图像, C.汉字)

        Dim sql As String = "select Yin,Bu,Gou,Ju,BiHua from Zi where Zi='" + 转义(C.汉字) + "'"
        Dim RS As String
        Dim D As New CyvoTo.MyDes
        Dt = Conn.ExecuteLite(sql, CommandType.Text)
        If Dt.Rows.Count > 0 Then
            Dim yin = Split(Dt.Rows(0).Item(0), "|")
            C.读音 = yin(0)
            For n = 0 To UBound(yin)
                C.音库.Add(yin(n))
            Next
            C.部首 = Dt.Rows(0).Item(1).ToString
            C.结构 = Dt.Rows(0).Item(2).ToString
            C.造句 = Dt.Rows(0).Item(3).ToString
            C.组词 = GetCi("GetCard", C.汉字, C.词数, C.词长)
            ' With Ver = 软件版本.笔顺 the BiHua column is always used. Otherwise it is used only when
            ' 数据.汉字.常用字 accepts the character, and "" is used for any other.
            RS = IIf(Dt.Rows(0).Item(4) Is Nothing, "", IIf(Ver <> 软件版本.笔顺, IIf(数据.汉字.常用字(C.汉字) = True, Dt.Rows(0).Item(4).ToString, ""), Dt.Rows(0).Item(4).ToString))
            ' Stroke data of 10 characters or fewer counts as absent. Only decrypted, upper-cased
            ' data is split, and only then does ReCA report the card as 过程.
            If RS.Length > 10 Then
                C.笔顺.全笔 = UCase(D.Decr(RS))
                C.笔顺.拆分("GetCard")
                RaiseEvent ReCA(C, 读取状态.过程)
            End If

        End If
    End Sub
    Public Function 读取笔划() As String
        Dim re As String = ""
        Return re
    End Function
    Dim _文字 As String = ""
    Public Property 文字() As String
        Get
            Return _文字
        End Get
        Set(ByVal value As String)
            _文字 = value
        End Set
    End Property
    ''' <summary>
    ''' Caches a card for each character of 文字, pausing 100 ms per character. 替换.提取 is 1-based,
    ''' hence n + 1, while 编号 is 0-based. A character with no Zi row is still cached, with only 汉字
    ''' and 编号 set.
    ''' </summary>
    Public Sub NewLite()
        For n = 0 To Len(文字) - 1
            Thread.Sleep(100)
            Dim hz As String = 替换.提取(文字, n + 1, 1)
            Dim c As Card = New Card With {.汉字 = hz, .编号 = n}

            If 卡库.FindIndex(Function(x As 卡) x.C.汉字 = c.汉字) < 0 Then
                Dim sql As String = "Select Yin, Bu, Gou, Ju, BiHua from Zi where Zi='" + 转义(c.汉字) + "'"
                Dim RS As String
                Dim D As New CyvoTo.MyDes
                Dt = Conn.ExecuteLite(sql, CommandType.Text)
                If Dt.Rows.Count > 0 Then
                    Dim yin = Split(Dt.Rows(0).Item(0), "|")
                    c.读音 = yin(0)
                    For i = 0 To UBound(yin)
                        c.音库.Add(yin(i))
                    Next
                    c.部首 = Dt.Rows(0).Item(1).ToString
                    c.结构 = Dt.Rows(0).Item(2).ToString().Replace("结构", "")
                    c.造句 = Dt.Rows(0).Item(3).ToString
                    c.组词 = GetCi("NewLite", c.汉字, c.词数, c.词长)
                    RS = IIf(Dt.Rows(0).Item(4) Is Nothing, "", Dt.Rows(0).Item(4).ToString)
                    If RS.Length > 10 Then
                        c.笔顺.全笔 = UCase(D.Decr(RS))
                        c.笔顺.拆分("NewLite")
                    End If
                End If
                Dim nk As New 卡
                nk.C = c
                nk.T = Now
                卡库.Add(nk)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Returns the cached card for Z and refreshes its timestamp T. Otherwise, including on an
    ''' empty Z or any exception, it returns a new card holding only Z and 编号. Unlike GetLite, it
    ''' never queries the database.
    ''' </summary>
    Public Function 读卡库(Z As String, 编号 As Long) As Card
        Dim c As Card = New Card With {.汉字 = Z, .编号 = 编号}
        Dim kl As Card
        If Z = "" Then
            kl = c
        Else
            Try
                Dim n As Int32 = 卡库.FindIndex(Function(x As 卡) x.C.汉字 = c.汉字)
                If n >= 0 Then
                    c = 卡库.Item(n).C
                    卡库.Item(n).T = Now()
                End If
            Catch ex As Exception
            End Try
            kl = c
        End If
        Return kl
    End Function
    ''' <summary>
    ''' Cache-first lookup. A cached card only gets 组词 filled when 词数 &gt; 0 and its 词组 list is
    ''' empty. A miss reads Lib\DB\&lt;UCase(替换.汉字转UT(Z))&gt;.ETX as JSON if it exists, otherwise
    ''' the Zi row (skipped for a single quote), then caches the card. Errors go to Trace and the
    ''' card is still returned.
    ''' </summary>
    Public Function GetLite(提示 As String, Z As String, 编号 As Long, Optional 词数 As Integer = 0, Optional 词长 As Integer = 2) As Card

        Dim c As Card = New Card With {.汉字 = Z, .编号 = 编号, .词数 = 词数, .词长 = 词长}
        Dim kl As Card
        If Z = "" Then
            kl = c
        Else
            Try
                Dim n As Int32 = 卡库.FindIndex(Function(x As 卡) x.C.汉字 = c.汉字)
                If n >= 0 Then
                    c = 卡库.Item(n).C
                    If 词数 > 0 And c.词组.Count <= 0 Then c.组词 = GetCi("GetLite", c.汉字, 词数, 词长)

                    卡库.Item(n).T = Now()
                Else
                    Dim p As String = AppDomain.CurrentDomain.BaseDirectory & "Lib\DB\" & UCase(替换.汉字转UT(c.汉字)) & ".ETX"

                    Dim newzi As New Zi()
                    If 文件.存在(p) Then
                        newzi = JsonConvert.DeserializeObject(Of Zi)(文件.读取(p))
                    Else
                        If c.汉字 <> "'" Then
                            Dim sql As String = "Select Yin, Bu, Gou, Ju, BiHua from Zi where Zi='" + 转义(c.汉字) + "'"
                            Dt = Conn.ExecuteLite(sql, CommandType.Text)
                            If Dt.Rows.Count > 0 Then
                                newzi.bdd = c.汉字
                                newzi.Yin = Dt.Rows(0).Item(0)
                                newzi.Bu = Dt.Rows(0).Item(1).ToString
                                newzi.Gou = Dt.Rows(0).Item(2).ToString().Replace("结构", "")
                                newzi.Ju = Dt.Rows(0).Item(3).ToString
                                newzi.BiHua = IIf(Dt.Rows(0).Item(4) Is Nothing, "", Dt.Rows(0).Item(4).ToString)
                            End If
                        End If
                    End If

                    Dim yin = Split(newzi.Yin, "|")
                    For n = 0 To UBound(yin)
                        c.读音 = yin(0)
                        c.音库.Add(yin(n))
                    Next
                    c.部首 = newzi.Bu
                    c.结构 = newzi.Gou
                    c.造句 = newzi.Ju
                    Dim D As New CyvoTo.MyDes
                    If newzi.BiHua.Length > 10 Then
                        c.笔顺.全笔 = UCase(D.Decr(newzi.BiHua))
                        c.笔顺.拆分("GetLite")
                    End If
                    Dim nk As New 卡
                    nk.C = c
                    nk.T = Now
                    卡库.Add(nk)
                End If
            Catch ex As Exception
                Trace.WriteLine(ex.ToString)
            End Try
            ' Every non-empty result passes through 模板.NewCard. 编号 and 字序 are then set from this
            ' call, because a cached card still carries the 编号 of the call that first created it.
            c = 模板.NewCard(c)
            c.编号 = 编号
            c.字序 = 编号
            kl = c
        End If
        Return kl
    End Function
    ''' <summary>
    ''' Caches a card for every Zi row whose character is not yet in 卡库, sleeping 200 ms per row. A
    ''' failing row is skipped silently, so one bad row does not end the loop.
    ''' </summary>
    Public Sub 全卡库()
        Dim sql As String = "Select Yin,Bu,Gou,Ju,BiHua,Zi from Zi"
        Dim RS As String
        Dim D As New CyvoTo.MyDes
        Dt = Conn.ExecuteLite(sql, CommandType.Text)
        For n = 0 To Dt.Rows.Count - 1
            Try
                Dim c As Card
                Thread.Sleep(200)
                c = New Card
                Dim yin = Split(Dt.Rows(n).Item(0), "|")
                c.读音 = yin(0)
                For i = 0 To UBound(yin)
                    c.音库.Add(yin(i))
                Next
                c.汉字 = Dt.Rows(n).Item(5).ToString
                Dim zp As String = AppDomain.CurrentDomain.BaseDirectory & "Lib\DB\" & 替换.汉字转UT(c.汉字).ToUpper & ".ETX"
                Dim newzi As New Zi()
                If 卡库.FindIndex(Function(x As 卡) x.C.汉字 = c.汉字) < 0 Then


                    newzi.bdd = c.汉字
                    newzi.Yin = Dt.Rows(0).Item(0)
                    newzi.Bu = Dt.Rows(0).Item(1).ToString
                    newzi.Gou = Dt.Rows(0).Item(2).ToString().Replace("结构", "")
                    newzi.Ju = Dt.Rows(0).Item(3).ToString
                    newzi.BiHua = IIf(Dt.Rows(0).Item(4) Is Nothing, "", Dt.Rows(0).Item(4).ToString)

                    ' The card's own fields come from row n. Gou has the text 结构 stripped, as in
                    ' NewLite and GetLite.
                    c.部首 = Dt.Rows(n).Item(1).ToString
                    c.结构 = Dt.Rows(n).Item(2).ToString().Replace("结构", "")
                    c.造句 = Dt.Rows(n).Item(3).ToString
                    c.组词 = GetCi("全卡库", c.汉字, c.词数, c.词长)
                    RS = IIf(Dt.Rows(n).Item(4) Is Nothing, "", Dt.Rows(n).Item(4).ToString)
                    If RS.Length > 10 Then
                        c.笔顺.全笔 = UCase(D.Decr(RS))
                        c.笔顺.拆分("")
                    End If
                    Dim nk As New 卡
                    nk.C = c
                    nk.T = Now
                    卡库.Add(nk)
                End If
            Catch ex As Exception
            End Try
        Next
    End Sub
    ''' <summary>
    ''' Loads every file under Lib\DB\ as a Zi JSON object and caches characters not yet present,
    ''' skipping unreadable files silently. It ends with 全卡库, which skips anything already cached,
    ''' so file data takes precedence over database rows.
    ''' </summary>
    Public Sub 全卡库从文件()
        Dim ar As List(Of IO.FileInfo)
        Dim ff As New Ford
        ar = ff.GetAllFF(AppDomain.CurrentDomain.BaseDirectory & "Lib\DB\", True)
        For Each f In ar
            Try
                Dim txt As String = 文件.读取(f.FullName)
                Dim newzi As Zi
                newzi = New Zi
                newzi = JsonConvert.DeserializeObject(Of Zi)(txt)
                If 卡库.FindIndex(Function(x As 卡) x.C.汉字 = newzi.bdd) < 0 Then
                    Dim gk As New Card
                    gk.汉字 = newzi.bdd
                    Dim yin = Split(newzi.Yin, "|")
                    For i = 0 To UBound(yin)
                        gk.读音 = yin(0)
                        gk.音库.Add(yin(i))
                    Next
                    gk.部首 = newzi.Bu
                    gk.结构 = newzi.Gou
                    gk.造句 = newzi.Ju
                    Dim D As New CyvoTo.MyDes
                    If newzi.BiHua.Length > 10 Then
                        gk.笔顺.全笔 = UCase(D.Decr(newzi.BiHua))
                        gk.笔顺.拆分("全卡库从文件")
                    End If
                    Dim cnk As New 卡()

                    cnk.C = gk
                    cnk.T = Now
                    卡库.Add(cnk)
                End If
            Catch ex As Exception
            End Try
        Next
        全卡库()
    End Sub
    Private Sub GCD(C As Card)
        Dim G As New GetCh
        AddHandler G.ReCA, AddressOf G_ReCA
        G.Card = C
        G.LiteCA()
    End Sub
    ''' <summary>
    ''' Receives a card whose 矢量 holds an encrypted path. Unless that raw value is "NOPATH", the
    ''' encrypted form is stored in Zi.Path and the card keeps the decrypted form. "NOPATH" clears
    ''' 矢量.
    ''' </summary>
    Public Sub G_ReCA(C As Card)

        Dim D As New CyvoTo.MyDes,
        RS As String, RD As String
        RS = C.矢量

        RD = D.解密(RS)

        If RS <> "NOPATH" Then
            Di = Conn.ExecuteNonLite("update zi set Path='" & 转义(RS) & "'  where Zi='" & 转义(C.汉字) & "' ", CommandType.Text)
            C.矢量 = RD
        Else
            C.矢量 = ""
        End If
        RaiseEvent ReCA(C, 读取状态.过程)
    End Sub
    ''' <summary>
    ''' Inverse direction of G_ReCA: C.矢量 arrives as plain text and is encrypted with Encr. Unless
    ''' the plain text is "NOPATH", the encrypted form is written to Zi.Path and left in C.矢量, so
    ''' the card holds ciphertext afterwards.
    ''' </summary>
    Public Sub 手拆入库(C As Card)
        Dim D As New CyvoTo.MyDes,
        RS As String

        RS = D.Encr(C.矢量)
        If C.矢量 <> "NOPATH" Then
            Di = Conn.ExecuteNonLite("update zi set Path='" & 转义(RS) & "'  where Zi='" & 转义(C.汉字) & "' ", CommandType.Text)
            C.矢量 = RS
        Else
            C.矢量 = ""
        End If
        RaiseEvent ReCA(C, 读取状态.过程)
    End Sub
    ''' <summary>
    ''' Stores the encrypted 矢量 as Zi.BiHua. When the character has no row, it inserts one with
    ''' empty Yin, Bu, Gou and Ju. When encryption yields "", nothing is written.
    ''' </summary>
    Public Sub 笔划入库(C As Card)
        Dim D As New CyvoTo.MyDes, RS As String = D.Encr(C.矢量)
        If RS <> "" Then
            Dim sql As String = "select Yin,Bu,Gou,Ju from Zi where Zi='" + 转义(C.汉字) + "'",
                Ds As String = ""
            Dt = Conn.ExecuteLite(sql, CommandType.Text)
            If Dt.Rows.Count <= 0 Then
                Ds = "insert into Zi(Zi,BiHua,Yin,Bu,Gou,Ju) values('" + 转义(C.汉字) + "','" + 转义(RS) + "','','','','')"
            Else
                Ds = "update zi set BiHua='" & 转义(RS) & "'  where Zi='" & 转义(C.汉字) & "'"
            End If
            Conn.ExecuteNonLite(Ds, CommandType.Text)
        End If
    End Sub
    ''' <summary>
    ''' Rewrites the character's .ETX JSON file under base path P, which must end with a separator.
    ''' Existing file content, or else the Zi row, is kept, and only BiHua is replaced by the
    ''' encrypted 矢量. GetLite and 全卡库从文件 then read this file instead of the database.
    ''' </summary>
    Public Sub 笔划文件(C As Card, P As String)
        Dim p1 As String = P & "Lib\DB\" & UCase(替换.汉字转UT(C.汉字)) & ".ETX",
        newzi As New Zi
        If 文件.存在(p1) Then
            newzi = JsonConvert.DeserializeObject(Of Zi)(文件.读取(p1))
        Else
            Dim sql As String = "Select Yin, Bu, Gou, Ju, BiHua from Zi where Zi='" + 转义(C.汉字) + "'"
            Dt = Conn.ExecuteLite(sql, CommandType.Text)

            If Dt.Rows.Count > 0 Then
                newzi.bdd = C.汉字
                newzi.Yin = Dt.Rows(0).Item(0)
                newzi.Bu = Dt.Rows(0).Item(1).ToString
                newzi.Gou = Dt.Rows(0).Item(2).ToString().Replace("结构", "")
                newzi.Ju = Dt.Rows(0).Item(3).ToString
                newzi.BiHua = IIf(Dt.Rows(0).Item(4) Is Nothing, "", Dt.Rows(0).Item(4).ToString)
            End If
        End If
        Dim D As New CyvoTo.MyDes, RS As String = D.Encr(C.矢量)

        newzi.BiHua = RS
        Call 文件.保存(p1, JsonConvert.SerializeObject(newzi))
    End Sub
    ''' <summary>
    ''' Concatenates, without separators, every Zi character whose Bu equals the trimmed 部首: rows
    ''' "a" and "b" give "ab". A blank 部首 returns 模板.文字库.独体字 instead.
    ''' </summary>
    Public Function 字(部首 As String) As String
        Dim s As String = ""
        部首 = 部首.Trim
        If 部首 <> "" Then
            Dim DS As String = "select Zi from Zi where Bu='" + 转义(部首) + "'"
            Dt = Conn.ExecuteLite(DS, CommandType.Text)
            If Dt.Rows.Count > 0 Then
                For n = 0 To Dt.Rows.Count - 1
                    s &= Dt.Rows(n)(0)
                Next
            End If
        Else
            s = 模板.文字库.独体字
        End If

        Return s
    End Function
    ''' <summary>
    ''' Builds the word list for 字 from table Ci. 长 &lt;= 1 drops the length filter. 数 &lt; 0
    ''' returns all matches, shortest first. 数 &gt; 0 returns that many at random. 数 = 0 skips the
    ''' query and returns an empty list. For 字 "a", 数 3 and 长 2, the SQL ends "like '%a%' and
    ''' length(Ci)=2 ORDER BY RANDOM() limit 3".
    ''' </summary>
    Public Function GetCi(提示 As String, 字 As String, 数 As Integer, 长 As Integer) As List(Of Card.Zu)
        Dim L As New List(Of Card.Zu)
        Dim changdu As String = IIf(长 <= 1, "", "and length(Ci)=" & 长)
        Dim shu As String = IIf(数 < 0, " ORDER BY length(Ci) ASC", " ORDER BY RANDOM() limit " & 数)
        Dim sql As String = "select Ci from Ci where Ci like '%" & 转义(字) & "%' " & changdu & shu

        Try
            If 数 <> 0 Then
                Dim tb As DataTable = Conn.ExecuteLite(sql, CommandType.Text)
                For n = 0 To tb.Rows.Count - 1
                    Dim ci As String = tb.Rows(n).Item(0)
                    ' Single-character entries are dropped, and Id keeps the row index, so Ids can
                    ' skip numbers. Each kept word is split into its characters in Cizu.
                    If ci.Length > 1 Then
                        Dim zu As New Card.Zu
                        zu.Id = n
                        For i = 0 To Len(ci) - 1 : zu.Cizu.Add(替换.提取(ci, i + 1, 1)) : Next
                        L.Add(zu)
                    End If
                Next
            End If

        Catch ex As Exception
            Tlog.输出(ex)
        End Try
        Return L
    End Function
    Private Sub GCH()
        Dim G As New GetCh
        AddHandler G.ReCh, AddressOf G_ReCH
        G.HanA = H.汉字
        G.LiteCh()
    End Sub
    ''' <summary>
    ''' The decrypted path is upper-cased before the "NOPATH" test, so any letter case matches.
    ''' Zi.Path receives the still-encrypted z.Path.
    ''' </summary>
    Private Sub G_ReCH(z As Hanzi)
        Dim D As New CyvoTo.MyDes
        H.矢量 = UCase(D.Decr(z.Path))
        If H.矢量 <> "NOPATH" Then
            Di = Conn.ExecuteNonLite("update zi set Path='" & 转义(z.Path) & "'  where Zi='" & 转义(H.汉字) & "' ", CommandType.Text)
        Else
            H.矢量 = ""
        End If
        RaiseEvent ReCA(H, 读取状态.过程)
    End Sub
    Dim _str As String = ""
    Public Property str() As String
        Get
            Return _str
        End Get
        Set(ByVal value As String)
            _str = value
        End Set
    End Property
    ''' <summary>
    ''' Parses str as "部首,char1,char2,…": "A,x,y" sets Bu = A on Zi rows x and y, then stores "x|y"
    ''' as the zi list of bu row A. The update replaces the existing list rather than adding to it.
    ''' Errors go to Tlog.
    ''' </summary>
    Public Sub BuShou()
        Try


            Dim S() As String
            S = Split(str, ",")
            Dim bu As String, zis As String = ""
            bu = S(0)
            For n = 1 To UBound(S)
                Dim z As String = S(n)
                Dim sql As String = "update Zi set bu='" & 转义(bu) & "' where zi='" & 转义(z) & "'"
                Di = Conn.ExecuteNonLite(sql, CommandType.Text)
                If zis = "" Then
                    zis = z
                Else
                    zis = zis & "|" & z
                End If
            Next
            Dim cun As String = "Select id from bu where bu='" & 转义(bu) & "'"
            Dt = Conn.ExecuteLite(cun, CommandType.Text)
            If Dt.Rows.Count <= 0 Then
                Di = Conn.ExecuteNonLite("insert into bu(bu,zi) values('" & 转义(bu) & "','" & 转义(zis) & "')", CommandType.Text)
            Else
                Di = Conn.ExecuteNonLite("update bu set zi='" & 转义(zis) & "' where bu ='" & 转义(bu) & "'", CommandType.Text)
            End If
        Catch ex As Exception
            Tlog.WriteEX(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Ignores an empty 部首. Otherwise it updates both the Zi row and any cached card, so later
    ''' cache hits see the new value. 更新结构 does the same for 结构.
    ''' </summary>
    Public Sub 更新部首(c As Card)
        Try
            If c.部首 <> "" Then
                Dim sql As String = "update Zi set Bu='" + 转义(c.部首) + "' where zi='" + 转义(c.汉字) + "'"
                Conn.ExecuteNonLite(sql, CommandType.Text)

                Dim index As Int32 = 卡库.FindIndex(Function(x As 卡) x.C.汉字 = c.汉字)
                If index >= 0 Then
                    卡库.Item(index).C.部首 = c.部首
                End If
            End If
        Catch ex As Exception
            Tlog.WriteEX(ex)
        End Try

    End Sub
    Public Sub 更新结构(c As Card)
        Try
            If c.结构 <> "" Then
                Dim sql As String = "update Zi set Gou='" + 转义(c.结构) + "' where zi='" + 转义(c.汉字) + "'"
                Trace.WriteLine("RS=" + sql)
                Conn.ExecuteNonLite(sql, CommandType.Text)

                Dim index As Int32 = 卡库.FindIndex(Function(x As 卡) x.C.汉字 = c.汉字)
                If index >= 0 Then
                    卡库.Item(index).C.结构 = c.结构
                End If
            End If
        Catch ex As Exception
            Tlog.WriteEX(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Joins 音库 with "|", the form GetYin and the loaders split: [a, b] becomes "a|b", and an empty
    ''' 音库 writes "". Unlike 更新部首, it leaves the cached card untouched.
    ''' </summary>
    Public Sub 更新拼音(c As Card)
        Dim yin As String = ""
        For n As Integer = 0 To c.音库.Count - 1
            yin = yin & IIf(n = 0, "", "|") & c.音库(n)
        Next
        Try

            Dim sql As String = "update Zi set yin='" + 转义(yin) + "' where zi='" + 转义(c.汉字) + "'"
            Conn.ExecuteNonLite(sql, CommandType.Text)
        Catch ex As Exception
            Trace.WriteLine(ex.ToString)
        End Try
    End Sub
    Public Sub UpGou()
        Try

            Dim sql As String = "update Zi set Gou='" + 转义(H.结构) + "' where zi='" + 转义(H.汉字) + "'"
            Conn.ExecuteNonLite(sql, CommandType.Text)
        Catch ex As Exception
            Tlog.WriteEX(ex)
        End Try
    End Sub
    Public Sub UpJu()
        Try
            Dim sql As String = "update Zi set ju='" + 转义(H.造句) + "' where zi='" + 转义(H.汉字) + "'"
            Conn.ExecuteNonLite(sql, CommandType.Text)
        Catch ex As Exception
            Tlog.Msg(ex, "易字帖")
        End Try
    End Sub
    Public Sub UpOt()
        Try
            Dim sql As String = "update Zi set Ot='" + 转义(H.附加) + "' where zi='" + 转义(H.汉字) + "'"
            Conn.ExecuteNonLite(sql, CommandType.Text)
        Catch ex As Exception
            Tlog.Msg(ex, "易字帖")
        End Try
    End Sub
    ''' <summary>
    ''' Inserts without checking for an existing row. The 词条 overload checks first and reports the
    ''' outcome through ReSta.
    ''' </summary>
    Public Sub InsertCi(ci As String)
        Di = Conn.ExecuteNonLite("Insert into Ci(Ci) values('" + 转义(ci) + "')", CommandType.Text)
    End Sub
    Public Sub InsertCi(ci As 词库.词条)
        Dim sql As String = "select Ci from Ci where Ci ='" & 转义(ci.ci) & "'"
        Dt = Conn.ExecuteLite(sql, CommandType.Text)
        If Dt.Rows.Count <= 0 Then
            Di = Conn.ExecuteNonLite("Insert into Ci(Ci,shi) values('" & 转义(ci.ci) & "','" & 转义(ci.explanation) & "')", CommandType.Text)
            RaiseEvent ReSta(ci.ci + ":已经入库")
        Else
            RaiseEvent ReSta(ci.ci + ":已经存在")
        End If
    End Sub
    ''' <summary>
    ''' Doubles single quotes so a value stays inside the quoted SQL literal built around it: "a'b"
    ''' becomes "a''b". Nothing becomes "".
    ''' </summary>
    Private Shared Function 转义(s As String) As String
        If s Is Nothing Then Return ""
        Return s.Replace("'", "''")
    End Function
End Class
