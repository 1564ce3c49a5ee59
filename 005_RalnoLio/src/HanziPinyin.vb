' Fills cards for each character of a text with their readings and a decrypted path. Each updated
' card is reported through ReHP, and status text goes through ReSta. Setting Achar rebuilds NowHY.
' All then looks up each distinct character in the shared ReadHY.LI cache, adds an entry when the
' character is missing, and copies the readings onto every matching card. GetPath sends the
' characters whose cards have no path to a GetCh worker. Its ReCh callback either stores the
' decoded path on the matching cards or requests that character again.
Imports System.Text.RegularExpressions
Imports CyvoTo

Public Class HanziPinyin
    Public Property Schar As String = "我"
    Public Property Bihua As Boolean = False
    Private FordFn As New Ford
    Private DES As New MyDes
    Private ReadOnly Server As String = New MyDes().decrypt(
            "208b9cb93a04a3acff459787f20c171aefc697daa0c66a2a4a0602ab9fb7047cf9f8c4c36042aa3fbf53e71a7fb0ee68", MyDes.编码类型.十六进制)
    ''' <summary>
    ''' Fires once per card, so a character that appears three times in Achar produces three events.
    ''' </summary>
    Public Event ReHP(H As Card)
    Public Event ReSta(S As String)
    ''' <summary>The characters to fill; setting it puts one card per character into NowHY.LI, index for index.</summary>
    Public Property Achar As String
        Get
            Return _Achar
        End Get
        Set(value As String)
            _Achar = value
            NowHY.Clear()
            NowHY.Add(Len(value) - 1, value)
        End Set
    End Property
    Private _Achar As String = ""
    '全部获取时
    Dim Yzi$ = "", Hzi$ = "", Ydu$ = ""
    Private ReadOnly Hdu$ = ""
    '查看读音去重复
    Dim cLi As New List(Of String)
    Dim Gi% = 0

    ''' <summary>
    ''' Joins two progress messages with a full-width semicolon. A progress value of exactly "1"
    ''' replaces that message with the finished text. All writes Ydu as position/total, for example
    ''' "3/10".
    ''' </summary>
    Private Sub Jindu()
        '全部获取时
        Dim Rya$ = IIf(Ydu = "1", "获取拼音已经全部结束", "正在获取" & Yzi & "的拼音，拼音获取进度为" & Ydu)
        Dim Ryh$ = IIf(Hdu = "1", "获取拼音已经全部结束", "正在获取" & Hzi & "的拼音，拼音获取进度为" & Hdu)
        RaiseEvent ReSta(Rya & "；" & Ryh)
    End Sub
    Public Sub All()
        '把所有的汉字从易字帖中获取出来
        For i As Integer = 1 To Achar.Length
            Dim ct As String = Mid(Achar, i, 1)
            If cLi.Contains(ct) Then
            Else
                cLi.Add(ct)
                Dim LyinH As Card = New Card
                ' ReadHY.LI caches readings per character across calls. Nothing here means the
                ' character has not been stored yet.
                LyinH = ReadHY.LI.Find(Function(x As Card) x.汉字 = ct) '一个汉字库的所有信息
                Yzi = ct   '主要作用
                Ydu = i & "/" & Achar.Length
                If LyinH Is Nothing Then
                    Try
                        LyinH = New Card
                        Schar = ct
                        Dim ar = Split(GetStr(), ",")
                        LyinH.汉字 = Schar
                        ' Element 0 of the split is skipped, and only later non-empty entries
                        ' become readings.
                        For j As Integer = 1 To UBound(ar)
                            Dim s$ = ar(j)
                            If s <> "" Then
                                LyinH.音库.Add(s)
                            End If
                        Next
                        ReadHY.LI.Add(LyinH) '将这个字的典型属性录入
                        Dim US = NowHY.LI.FindAll(Function(x As Card) x.汉字 = ct)
                        For l As Integer = 0 To US.Count - 1
                            Try
                                Dim s = US(l)
                                s.音库 = LyinH.音库
                                ' An empty reading list makes this index throw. The per-card Catch
                                ' logs the error and the loop moves on to the next card.
                                s.读音 = LyinH.音库(0).ToString
                                RaiseEvent ReHP(s)
                            Catch ex As Exception
                                Tlog.输出(ex)
                            End Try
                            Threading.Thread.Sleep(1)
                        Next
                    Catch
                    End Try
                Else
                    Try
                        ' For a cached character, every NowHY card holding it gets the cached
                        ' readings, with the first reading as its current one.
                        For l As Integer = 0 To NowHY.LI.Count - 1
                            If NowHY.LI(l).汉字 = ct Then
                                NowHY.LI(l).音库 = LyinH.音库
                                NowHY.LI(l).读音 = LyinH.音库(0).ToString
                                RaiseEvent ReHP(NowHY.LI(l))
                            End If
                        Next
                    Catch ex As Exception
                        Tlog.输出(ex)
                    End Try
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Relies on NowHY.LI holding the card for each Achar character at the same index. Only
    ''' characters whose path is still empty are requested, repeats included.
    ''' </summary>
    Public Sub GetPath()
        Dim dtr As String = ""
        For i As Integer = 1 To Achar.Length
            Dim ct As String = Mid(Achar, i, 1)
            If NowHY.LI(i - 1).矢量 = "" Then
                dtr = dtr & ct
            End If
        Next
        GetChar(dtr)
    End Sub
    Private Sub GetChar(N As String)
        Trace.WriteLine("重新获取：" & N)
        Dim ga As GetCh
        ga = New GetCh With {.HanA = N}
        AddHandler ga.ReCh, AddressOf Gp_ReCh
        ga.mn()
    End Sub
    ''' <summary>
    ''' The decrypted path is uppercased first. A result with any character above code 255 counts as
    ''' a failed decode, and that character is requested again on its own.
    ''' </summary>
    Private Sub Gp_ReCh(z As Hanzi)
        Dim PathS = UCase(DES.Decr(z.Path))
        If IsBadPath(PathS) Then
            Trace.WriteLine(z.Han & "出现了错误")
            GetChar(z.Han)
        Else
            Dim ct As String = z.Han
            Dim ULi = NowHY.LI.FindAll(Function(x As Card) x.汉字 = ct)
            For Each s As Card In ULi
                s.矢量 = PathS
                RaiseEvent ReHP(s)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Looks up only Schar. It reuses the cached readings when they exist, otherwise it builds and
    ''' caches a new entry. Either way a fresh card is raised, and NowHY is left untouched.
    ''' </summary>
    Public Sub Search()
        Dim LyinH As New Card
        Dim Vi = False
        For ii As Integer = 0 To ReadHY.LI.Count - 1
            If ReadHY.LI(ii).汉字 = Schar Then
                LyinH.汉字 = Schar
                LyinH.音库 = ReadHY.LI(ii).音库
                Vi = True
                Exit For
            End If
        Next
        If Vi = False Then
            Dim ar = Split(GetStr(), ",")
            LyinH.汉字 = Schar
            For j As Integer = 1 To UBound(ar)
                Dim s$ = ar(j)
                If s <> "" Then
                    LyinH.音库.Add(s)
                End If
            Next
            ReadHY.LI.Add(LyinH) '将这个字的典型属性已经录入了
        End If
        RaiseEvent ReHP(LyinH)
    End Sub
    Private Function GetStr() As String
        Return ""
    End Function
    ''' <summary>
    ''' Returns True when the text contains any character outside 0–255. "M10 20" gives False, and
    ''' any text containing a Han character gives True.
    ''' </summary>
    Public Function IsBadPath(InputStr) As Boolean
        Dim Pattern$ = "[^\x00-\xff]"
        Dim chars As Boolean = False
        Dim regxonechar As Regex = New Regex(Pattern) '用到Regex需要引用System.Text.RegularExpressions;    
        If regxonechar.IsMatch(InputStr) Then
            chars = True
        Else
            chars = False
        End If
        Return chars
    End Function


    ''' <summary>
    ''' Forwards a finished card. It then reports overall completion once Gi has reached the length
    ''' of Achar, or otherwise completion of that one character.
    ''' </summary>
    Private Sub Db_ReHy(h As Card)
        RaiseEvent ReHP(h)
        If Gi >= Achar.Length Then
            RaiseEvent ReSta("已经全部拆解结束")
        Else
            RaiseEvent ReSta("拆解汉字" & h.汉字 & "结束")
        End If
    End Sub

    Private Sub Db_ReSta(s As String)
        RaiseEvent ReSta(s)
    End Sub
End Class
