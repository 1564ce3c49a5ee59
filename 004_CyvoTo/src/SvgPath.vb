' Transforms SVG path data held in Content: it scales it from OSize to Nsize, mirrors it about the
' middle of OSize, or shifts it by Mpoint. Every transform first normalizes Content with Sort and
' writes that text back. It then cuts the text into single commands with the RStr pattern, and Arr
' splits each command into its letter and numbers. A small nested class for that letter transforms
' the command and prints it back, and the joined pieces go to ReP handlers rather than being
' returned. Only the normalized text is stored, so repeated calls transform the same source again
' instead of compounding.
Imports System.Text.RegularExpressions

Namespace CyvoTo
Public Class SvgPath

#Region "变量定义"
    'CLASS变量
    Private _Content As String
    Public Property Content As String
        Get
            Return _Content
        End Get
        Set(value As String)
            _Content = value
        End Set
    End Property
    ''' <summary>
    ''' Source box of the path: the zoom ratio divides by its sides, and the mirrors reflect within
    ''' it, so X becomes OSize.Width - X.
    ''' </summary>
    Private _OSize As Size
    Public Property OSize As Size
        Get
            Return _OSize
        End Get
        Set(value As Size)
            _OSize = value
        End Set
    End Property
    ''' <summary>
    ''' Target size for zooming; each axis is scaled by Nsize over OSize on its own, so unequal
    ''' ratios stretch the path.
    ''' </summary>
    Private _Nsize As Size
    Public Property Nsize As Size
        Get
            Return _Nsize
        End Get
        Set(value As Size)
            _Nsize = value
        End Set
    End Property
    ''' <summary>
    ''' Offset that Move adds to absolute commands only; relative commands are passed a zero point.
    ''' </summary>
    Private _Mpoint As Windows.Point
    Public Property Mpoint As Windows.Point
        Get
            Return _Mpoint
        End Get
        Set(value As Windows.Point)
            _Mpoint = value
        End Set
    End Property
    Private _Data As String
    Public Property Data As String
        Get
            Return _Data
        End Get
        Set(value As String)
            _Data = value
        End Set
    End Property
    Private _RStr As String
    ''' <summary>
    ''' Pattern for one command, used both by Sort and by the path methods; changing it changes how
    ''' text is split as well as what is transformed.
    ''' </summary>
    Public Property RStr As String
        Get
            Return _RStr
        End Get
        Set(value As String)
            _RStr = value
        End Set
    End Property
    '传递参数
    Delegate Sub RePEventHandler(ByVal text As String)
    ''' <summary>
    ''' Raised once by each public transform with the whole transformed path; with no handler
    ''' attached, the result is simply dropped.
    ''' </summary>
    Public Event ReP As RePEventHandler

    ''' <summary>
    ''' Defaults let the transforms run without setup; the sample Content is read against a 1024 by
    ''' 1024 source box and zoomed to 300 by 300.
    ''' </summary>
    Public Sub New()
        Content = "M 221 674    Q 261 681    302 699 Q 321 709        332 698 Q 339 692 329 673 Q 284 577 295 557 Q 295 556 298 552 Q 361 462 345 444 Q 339 432 316 435 Q 286 438 255 436 Q 233 435 259 423 Q 314 401 365 371 Q 380 359 392 373 Q 405 383 410 408 Q 420 465 349 541 Q 309 581 346 620 Q 385 680 408 695 Q 427 705 418 719 Q 405 738 369 757 Q 350 764 335 754 Q 277 714 209 702 L 221 674 ZM 209 702 Q 194 717 166 727 Q 154 731 142 727 Q 133 721 140 707 Q 144 691 150 676 Q 186 613 167 224 Q 161 170 146 107 Q 131 43 171 -6 Q 184 -22 196 -7 Q 215 23 214 154 Q 217 625 220 656 Q 221 666 221 674 L 209 702 ZM 501 709 Q 520 685 542 657 Q 552 644 566 643 Q 575 642 581 653 Q 587 665 583 692 Q 582 710 556 726 Q 496 757 484 755 Q 480 752 479 741 Q 480 731 501 709 ZM 717 772 Q 711 759 654 674 Q 645 658 661 662 Q 691 680 761 731 Q 779 747 801 759 Q 822 769 810 787 Q 797 803 770 815 Q 745 828 733 824 Q 721 823 726 809 Q 730 791 717 772 ZM 486 574 Q 449 567 475 550 Q 520 526 575 540 Q 662 556 752 576 Q 792 586 799 591 Q 808 598 803 608 Q 796 620 766 627 Q 741 633 640 601 Q 498 577 486 574 ZM 532 492 Q 523 444 408 350 Q 392 338 413 341 Q 462 341 555 432 Q 577 454 588 464 Q 597 473 595 481 Q 594 491 572 498 Q 550 507 540 504 Q 534 503 532 492 ZM 675 484 Q 739 447 819 388 Q 835 375 848 373 Q 855 373 860 382 Q 869 395 851 429 Q 830 478 671 510 Q 662 513 663 502 Q 664 492 675 484 ZM 438 291 Q 425 298 407 300 Q 397 303 390 297 Q 384 291 391 280 Q 409 258 419 234 Q 428 209 456 105 L 488 108 Q 464 225 463 259 L 438 291 ZM 809 141 Q 840 243 868 283 Q 878 292 874 303 Q 868 318 814 345 Q 799 352 786 349 Q 629 315 438 291 L 463 259 Q 470 260 475 262 Q 506 269 538 275 L 563 280 Q 603 290 649 296 L 692 303 Q 767 319 785 307 Q 791 303 790 285 Q 778 222 754 134 L 809 141 ZM 590 116 Q 594 149 566 268 Q 566 275 563 280 L 538 275 Q 556 131 557 129 Q 557 123 566 114 L 590 116 ZM 669 124 Q 687 167 702 223 Q 706 242 718 266 Q 728 279 719 286 Q 710 295 692 303 L 649 296 Q 673 272 647 142 Q 646 130 645 121 L 669 124 ZM 456 105 Q 398 102 341 97 Q 320 96 335 78 Q 348 65 365 59 Q 384 52 401 56 Q 611 102 925 82 Q 944 82 949 90 Q 955 100 940 115 Q 886 157 827 144 Q 818 144 809 141 L 754 134 Q 714 130 669 124 L 645 121 Q 635 122 624 120 Q 608 119 590 116 L 566 114 Q 526 113 488 108 L 456 105 Z"
        OSize = New Size(1024, 1024)
        Nsize = New Size(300, 300)
        Mpoint = New Windows.Point(0, 0)
        Data = ""
        ' A match is one command letter plus the run of digits, spaces, minus signs and dots after
        ' it, so it ends at the next letter. For example, "M 1 2 L 3 4" gives "M 1 2 " and "L 3
        ' 4". Commas are not in the set, which is why Sort must replace them before any matching.
        RStr = "[MLHVCSQTAmlhvcsqtaZz]{1}[\d|\s|\-|\.]*"
    End Sub

    ''' <summary>
    ''' One parsed command: Key is its letter and Arr its numbers, or Nothing when no numbers
    ''' followed.
    ''' </summary>
    Private Class Act
        Private _Key As String
        '字母
        Public Property Key As String
            Get
                Return _Key
            End Get
            Set(value As String)
                _Key = value
            End Set
        End Property
        '附参数
        Private _Arr As Array
        Public Property Arr As Array
            Get
                Return _Arr
            End Get
            Set(value As Array)
                _Arr = value
            End Set
        End Property
        Public Sub New()
            Key = ""
        End Sub
    End Class

#End Region

#Region "公共方法"

    ''' <summary>
    ''' Runs Li and throws its list away; the only lasting effect is that Content is left
    ''' normalized.
    ''' </summary>
    Public Sub Toli()
        Li() '测试代码
    End Sub
    ''' <summary>
    ''' The four public subs deliver their result only through ReP. An exception from parsing leaves
    ''' ZPath, YPath and XPath, while MPath turns it into an empty string.
    ''' </summary>
    Public Sub ZPath()
        RaiseEvent ReP(ZoomPath)
    End Sub
    Public Sub YPath()
        RaiseEvent ReP(MirYPath)
    End Sub
    Public Sub XPath()
        RaiseEvent ReP(MirXPath)
    End Sub
    Public Sub MPath()
        RaiseEvent ReP(MovePath)
    End Sub

    ''' <summary>
    ''' Commands are zoomed one by one and joined with no separator, which stays valid because each
    ''' letter starts a new command. With the defaults, "M 221 674" becomes "M 64.74609375
    ''' 197.4609375", since 300 / 1024 * 221 = 64.74609375. Content keeps only the normalized input,
    ''' so a second call gives the same output rather than zooming twice.
    ''' </summary>
    Function ZoomPath() As String
        Dim result As String = ""
        Content = Sort(Content)
        Dim rgx As New Regex(RStr)
        Dim matches As MatchCollection = rgx.Matches(Content)
        For i As Integer = 0 To matches.Count - 1
            Dim item As String = matches.Item(i).ToString
            item = Zoom(item)
            result = result + item
        Next
        Return result
    End Function
    ''' <summary>
    ''' Mirrors top to bottom: each command is reflected on its own through MirY, and the pieces are
    ''' joined as in ZoomPath.
    ''' </summary>
    Private Function MirYPath() As String
        Dim result As String = ""
        Content = Sort(Content)
        Dim rgx As New Regex(RStr)
        Dim matches As MatchCollection = rgx.Matches(Content)
        For i As Integer = 0 To matches.Count - 1
            Dim item As String = matches.Item(i).ToString
            item = MirY(item)
            result = result + item
        Next
        Return result
    End Function
    ''' <summary>
    ''' Mirrors left to right through MirX, using the same loop as the other transforms.
    ''' </summary>
    Private Function MirXPath() As String
        Dim result As String = ""
        Content = Sort(Content)
        Dim rgx As New Regex(RStr)
        Dim matches As MatchCollection = rgx.Matches(Content)
        For i As Integer = 0 To matches.Count - 1
            Dim item As String = matches.Item(i).ToString
            item = MirX(item)
            result = result + item
        Next
        Return result
    End Function
    Private Function MovePath() As String
        ' Unlike the other transforms, any failure here, such as a bare L with no numbers, yields
        ' an empty string, which ReP then passes on.
        Try
            Dim result As String = ""
            Content = Sort(Content)
            Dim rgx As New Regex(RStr)
            Dim matches As MatchCollection = rgx.Matches(Content)
            For i As Integer = 0 To matches.Count - 1
                Dim item As String = matches.Item(i).ToString
                item = Move(item)
                result = result + item
            Next
            Return result
        Catch ex As Exception
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' Zooms like ZoomPath but keeps each command as a separate list item; it first writes an empty
    ''' line to Trace.
    ''' </summary>
    Private Function Li() As List(Of String)
        Content = Sort(Content)
        Dim result As New List(Of String)
        Dim rgx As New Regex(RStr)
        Dim matches As MatchCollection = rgx.Matches(Content)
        Trace.WriteLine("")
        For i As Integer = 0 To matches.Count - 1
            Dim item As String = matches.Item(i).ToString
            item = Zoom(item)
            result.Add(item)
        Next
        Return result
    End Function

#End Region

#Region "私有方法"

    ''' <summary>
    ''' The order of steps matters. Separators are unified first, whitespace is collapsed, then
    ''' commands are regrouped. Only after that do Arr and 分组 split on a single space. Running Sort
    ''' on already sorted text changes nothing, so each transform can call it again safely.
    ''' </summary>
    Private Shadows Function Sort(ByVal text As String) As String
        ' Commas become spaces, so "10,20" yields two numbers.
        text = text.Replace(",", " ")
        ' A space is put before every minus, so "10-20" splits into 10 and -20 and "M-5" into M
        ' and -5; the extra spaces are collapsed next.
        text = text.Replace("-", " -")
        ' One space between items means Split on " " later gives no empty items between numbers.
        text = Regex.Replace(text, "\s+", " ")
        ' Numbers that repeat a command without its letter get the letter again, as in SVG.
        text = Regex.Replace(text, RStr, Function(mt) 分组(mt.Value))
        ' A path's first m is absolute, as in SVG, so it is written M.
        text = Regex.Replace(text, "^\s*m", "M")
        Return text
    End Function
    ''' <summary>
    ''' Writes the letter of one command before each of its groups of numbers. After M or m the
    ''' further pairs are L or l. A group too short is left for Arr to throw on, as before.
    ''' </summary>
    Private Shared Function 分组(ByVal text As String) As String
        ' The key keeps its case, so a relative command stays relative, while n is chosen from its
        ' uppercase form.
        Dim key As String = Mid(text, 1, 1)
        Dim n As Integer
        Select Case UCase(key)
            Case "H", "V" : n = 1
            Case "M", "L", "T" : n = 2
            Case "S", "Q" : n = 4
            Case "C" : n = 6
            Case "A" : n = 7
            Case Else : Return text
        End Select
        Dim 数 As String() = Split(Trim(Mid(text, 2)), " ")
        ' Text that already fits one group, or has fewer numbers, is returned as it is; this is
        ' what makes a second Sort harmless.
        If 数.Length <= n Then Return text
        Dim result As String = ""
        ' Steps through the numbers n at a time. For example, "m 1 2 3 4 5 6 " becomes "m 1 2 l 3
        ' 4 l 5 6 ". The trailing space after each group keeps the groups apart once they are
        ' joined.
        For i As Integer = 0 To 数.Length - 1 Step n
            result &= key & " " & String.Join(" ", 数, i, Math.Min(n, 数.Length - i)) & " "
            ' Only M and m switch letter after their first pair; every other command repeats its
            ' own letter for each group.
            If key = "M" Then key = "L"
            If key = "m" Then key = "l"
        Next
        Return result
    End Function
    ''' <summary>
    ''' Splits one match into its letter and its numbers, read with a dot as the decimal point
    ''' whatever the system's culture. A bare letter leaves Arr as
    ''' Nothing. Only Z and z reach the Case Else branches, which never read Arr. The trailing space
    ''' of a match is trimmed so the last item is not empty.
    ''' </summary>
    Private Shadows Function Arr(ByVal text As String) As Act
        Dim result As New Act
        result.Key = Mid(text, 1, 1)
        If text.Length > 1 Then
            text = Mid(text, 2, Len(text) - 1)
            text = Trim(text)
            ' Splitting on a single space relies on Sort having collapsed whitespace; an item that
            ' is not a number makes Double.Parse throw.
            result.Arr = Array.ConvertAll(Split(text, " "), Function(n) Double.Parse(n, Globalization.CultureInfo.InvariantCulture))
        End If
        Return result
    End Function
    ''' <summary>
    ''' Each command gets a fresh nested object, so the fields that Zoom changes are never shared
    ''' between commands.
    ''' </summary>
    Private Shadows Function Zoom(ByVal text As String) As String
        Dim cmd As Act = Arr(text)
        Select Case cmd.Key
            Case "M", "m"
                ' The With initializer runs after the constructor, so the nested class's default
                ' sizes are replaced before Zoom reads them.
                Return New SvgPath.M(cmd) With {.OSize = OSize, .Nsize = Nsize}.Zoom
            Case "L", "l"
                Return New SvgPath.L(cmd) With {.OSize = OSize, .Nsize = Nsize}.Zoom
            Case "Q", "q"
                Return New SvgPath.Q(cmd) With {.OSize = OSize, .Nsize = Nsize}.Zoom
            Case "H", "h"
                Return New SvgPath.H(cmd) With {.OSize = OSize, .Nsize = Nsize}.Zoom
            Case "V", "v"
                Return New SvgPath.V(cmd) With {.OSize = OSize, .Nsize = Nsize}.Zoom
            Case "A", "a"
                Return New SvgPath.A(cmd) With {.OSize = OSize, .Nsize = Nsize}.Zoom
            Case "C", "c"
                Return New SvgPath.C(cmd) With {.OSize = OSize, .Nsize = Nsize}.Zoom
            Case "S", "s"
                Return New SvgPath.S(cmd) With {.OSize = OSize, .Nsize = Nsize}.Zoom
            Case "T", "t"
                Return New SvgPath.T(cmd) With {.OSize = OSize, .Nsize = Nsize}.Zoom
            ' Z and z both come out as "Z", which closes the subpath the same way in SVG.
            Case Else
                Return "Z"
        End Select
    End Function
    ''' <summary>
    ''' Reflects y about the middle of the box. With OSize 1024, "M 221 674" becomes "M 221 350",
    ''' and "l 5 7" becomes "l 5 -7" because of the zero box below.
    ''' </summary>
    Private Shadows Function MirY(ByVal text As String) As String
        Dim cmd As Act = Arr(text)
        ' A lowercase command holds offsets, which a mirror negates: they are mirrored in a box of
        ' size 0.
        Dim 框 As Size = If(cmd.Key = LCase(cmd.Key), New Size(0, 0), OSize)
        Select Case cmd.Key
            Case "M", "m"
                Return New SvgPath.M(cmd) With {.OSize = 框, .Nsize = Nsize}.MirY
            Case "L", "l"
                Return New SvgPath.L(cmd) With {.OSize = 框, .Nsize = Nsize}.MirY
            Case "Q", "q"
                Return New SvgPath.Q(cmd) With {.OSize = 框, .Nsize = Nsize}.MirY
            Case "H", "h"
                Return New SvgPath.H(cmd) With {.OSize = 框, .Nsize = Nsize}.MirY
            Case "V", "v"
                Return New SvgPath.V(cmd) With {.OSize = 框, .Nsize = Nsize}.MirY
            Case "A", "a"
                Return New SvgPath.A(cmd) With {.OSize = 框, .Nsize = Nsize}.MirY
            Case "C", "c"
                Return New SvgPath.C(cmd) With {.OSize = 框, .Nsize = Nsize}.MirY
            Case "S", "s"
                Return New SvgPath.S(cmd) With {.OSize = 框, .Nsize = Nsize}.MirY
            Case "T", "t"
                Return New SvgPath.T(cmd) With {.OSize = 框, .Nsize = Nsize}.MirY
            Case Else
                Return "Z"
        End Select
    End Function
    ''' <summary>
    ''' Reflects x the same way. With width 1024, "L 221 674" becomes "L 803 674", and "h 10"
    ''' becomes "h -10".
    ''' </summary>
    Private Shadows Function MirX(ByVal text As String) As String
        Dim cmd As Act = Arr(text)
        ' A lowercase command holds offsets, which a mirror negates: they are mirrored in a box of
        ' size 0.
        Dim 框 As Size = If(cmd.Key = LCase(cmd.Key), New Size(0, 0), OSize)
        Select Case cmd.Key
            Case "M", "m"
                Return New SvgPath.M(cmd) With {.OSize = 框, .Nsize = Nsize}.MirX
            Case "L", "l"
                Return New SvgPath.L(cmd) With {.OSize = 框, .Nsize = Nsize}.MirX
            Case "Q", "q"
                Return New SvgPath.Q(cmd) With {.OSize = 框, .Nsize = Nsize}.MirX
            Case "H", "h"
                Return New SvgPath.H(cmd) With {.OSize = 框, .Nsize = Nsize}.MirX
            Case "V", "v"
                Return New SvgPath.V(cmd) With {.OSize = 框, .Nsize = Nsize}.MirX
            Case "A", "a"
                Return New SvgPath.A(cmd) With {.OSize = 框, .Nsize = Nsize}.MirX
            Case "C", "c"
                Return New SvgPath.C(cmd) With {.OSize = 框, .Nsize = Nsize}.MirX
            Case "S", "s"
                Return New SvgPath.S(cmd) With {.OSize = 框, .Nsize = Nsize}.MirX
            Case "T", "t"
                Return New SvgPath.T(cmd) With {.OSize = 框, .Nsize = Nsize}.MirX
            Case Else
                Return "Z"
        End Select
    End Function
    ''' <summary>
    ''' With Mpoint (10, 20), "M 221 674" becomes "M 231 694". Relative commands such as "l 5 7"
    ''' come out unchanged, since shifting their start point already moves them.
    ''' </summary>
    Private Shadows Function Move(ByVal text As String) As String
        Dim cmd As Act = Arr(text)
        ' A lowercase command holds offsets from the point before it, which the move has shifted
        ' already.
        Dim 移 As Windows.Point = If(cmd.Key = LCase(cmd.Key), New Windows.Point(0, 0), Mpoint)
        Select Case cmd.Key
            Case "M", "m"
                Return New SvgPath.M(cmd) With {.OSize = OSize, .Nsize = Nsize, .Mpoint = 移}.Move
            Case "L", "l"
                Return New SvgPath.L(cmd) With {.OSize = OSize, .Nsize = Nsize, .Mpoint = 移}.Move
            Case "Q", "q"
                Return New SvgPath.Q(cmd) With {.OSize = OSize, .Nsize = Nsize, .Mpoint = 移}.Move
            Case "H", "h"
                Return New SvgPath.H(cmd) With {.OSize = OSize, .Nsize = Nsize, .Mpoint = 移}.Move
            Case "V", "v"
                Return New SvgPath.V(cmd) With {.OSize = OSize, .Nsize = Nsize, .Mpoint = 移}.Move
            Case "A", "a"
                Return New SvgPath.A(cmd) With {.OSize = OSize, .Nsize = Nsize, .Mpoint = 移}.Move
            Case "C", "c"
                Return New SvgPath.C(cmd) With {.OSize = OSize, .Nsize = Nsize, .Mpoint = 移}.Move
            Case "S", "s"
                Return New SvgPath.S(cmd) With {.OSize = OSize, .Nsize = Nsize, .Mpoint = 移}.Move
            Case "T", "t"
                Return New SvgPath.T(cmd) With {.OSize = OSize, .Nsize = Nsize, .Mpoint = 移}.Move
            Case Else
                Return "Z"
        End Select
    End Function

#End Region

#Region "Class"

    'M/m x y
    Private Class M
        ''' <summary>
        ''' Key holds the letter as parsed, so its case, absolute or relative, is carried through to
        ''' the output.
        ''' </summary>
        Private Key As String
        'M x y
        Public Property X As Double = 0
        Public Property Y As Double = 0
        ''' <summary>
        ''' These defaults are always overwritten by SvgPath's initializer before any transform is
        ''' called.
        ''' </summary>
        Public Property OSize As New Size(1024, 1024)
        Public Property Nsize As New Size(100, 100)
        Public Property Mpoint As New Windows.Point(0, 0)

        ''' <summary>
        ''' With a zero box from SvgPath, this is X = -X, which reverses a relative offset.
        ''' </summary>
        Public Shadows Function MirX() As String
            X = OSize.Width - X
            Return reStr()
        End Function
        Public Shadows Function MirY() As String
            Y = OSize.Height - Y
            Return reStr()
        End Function
        Public Shadows Function Zoom() As String
            ' Division comes first, giving the ratio as a Double. For example, 300 / 1024 * 221 =
            ' 64.74609375. A zero OSize side gives an infinite or NaN coordinate rather than an
            ' exception.
            X = Nsize.Width / OSize.Width * X
            Y = Nsize.Height / OSize.Height * Y
            Return reStr()
        End Function
        Public Shadows Function Move() As String
            X = X + Mpoint.X
            Y = Y + Mpoint.Y
            Return reStr()
        End Function
        Private Shadows Function reStr() As String
            ' Invariant formatting writes a dot as the decimal point, matching the invariant parse
            ' in Arr, so the output can be fed back as Content. There is no trailing space; the
            ' next command's letter separates it.
            Return FormattableString.Invariant($"{Key} {X} {Y}")
        End Function

        Public Sub New(ByVal cmd As Act)
            Key = "M"
            ' The first assignment is replaced here; the output keeps the letter from cmd, not
            ' "M".
            Key = cmd.Key
            ' Each item is a number from Arr. A missing item throws; Sort has given each further pair
            ' its own letter.
            X = cmd.Arr(0)
            Y = cmd.Arr(1)
        End Sub
    End Class
    'L/l x y
    Private Class L
        ''' <summary>
        ''' Same as M apart from its letter; Sort also turns the extra pairs after an M into L
        ''' commands that land here.
        ''' </summary>
        Private Key As String
        'L x y
        Public Property X As Double = 0
        Public Property Y As Double = 0
        Public Property OSize As New Size(1024, 1024)
        Public Property Nsize As New Size(100, 100)
        Public Property Mpoint As New Windows.Point(0, 0)

        Public Shadows Function MirX() As String
            X = OSize.Width - X
            Return reStr()
        End Function
        Public Shadows Function MirY() As String
            Y = OSize.Height - Y
            Return reStr()
        End Function
        Public Shadows Function Zoom() As String
            X = Nsize.Width / OSize.Width * X
            Y = Nsize.Height / OSize.Height * Y
            Return reStr()
        End Function
        Public Shadows Function Move() As String
            X = X + Mpoint.X
            Y = Y + Mpoint.Y
            Return reStr()
        End Function
        Private Shadows Function reStr() As String
            Return FormattableString.Invariant($"{Key} {X} {Y}")
        End Function

        Public Sub New(ByVal cmd As Act)
            Key = "L"
            Key = cmd.Key
            X = cmd.Arr(0)
            Y = cmd.Arr(1)
        End Sub

    End Class
    'H/h x
    Private Class H
        Private Key As String
        'H x
        Public Property X As Double = 0
        Public Property OSize As New Size(1024, 1024)
        Public Property Nsize As New Size(100, 100)
        Public Property Mpoint As New Windows.Point(0, 0)

        ''' <summary>
        ''' A horizontal line has only an x to reflect.
        ''' </summary>
        Public Shadows Function MirX() As String
            X = OSize.Width - X
            Return reStr()
        End Function
        ''' <summary>
        ''' Left unchanged, since an H command carries no y value.
        ''' </summary>
        Public Shadows Function MirY() As String
            Return reStr()
        End Function
        ''' <summary>
        ''' Only the width ratio applies; an H command has no y to scale.
        ''' </summary>
        Public Shadows Function Zoom() As String
            X = Nsize.Width / OSize.Width * X
            Return reStr()
        End Function
        Public Shadows Function Move() As String
            X = X + Mpoint.X
            Return reStr()
        End Function
        Private Shadows Function reStr() As String
            Return FormattableString.Invariant($"{Key} {X}")
        End Function

        Public Sub New(ByVal cmd As Act)
            Key = "H"
            Key = cmd.Key
            X = cmd.Arr(0)
        End Sub
    End Class
    'V/v y 
    Private Class V
        Private Key As String
        'V y
        Public Property Y As Double = 0
        Public Property OSize As New Size(1024, 1024)
        Public Property Nsize As New Size(100, 100)
        Public Property Mpoint As New Windows.Point(0, 0)

        ''' <summary>
        ''' Left unchanged, since a V command carries no x value.
        ''' </summary>
        Public Shadows Function MirX() As String
            Return reStr()
        End Function
        Public Shadows Function MirY() As String
            Y = OSize.Height - Y
            Return reStr()
        End Function
        Public Shadows Function Zoom() As String
            ' Only the height ratio applies to the single y value.
            Y = Nsize.Height / OSize.Height * Y
            Return reStr()
        End Function
        Public Shadows Function Move() As String
            Y = Y + Mpoint.Y
            Return reStr()
        End Function
        Private Shadows Function reStr() As String
            Return FormattableString.Invariant($"{Key} {Y}")
        End Function

        Public Sub New(ByVal cmd As Act)
            Key = "V"
            Key = cmd.Key
            Y = cmd.Arr(0)
        End Sub
    End Class
    'A/a rx ry x-axis-rotation large-arc-flag   sweep-flag     x y
    Private Class A
        Private Key As String
        'A rx ry x-axis-rotation large-arc-flag   sweep-flag     x y
        Public Property RX As Double = 0
        Public Property RY As Double = 0
        Public Property XR As Double = 0
        Public Property FL1 As Double = 0
        Public Property FL2 As Double = 0
        Public Property X As Double = 0
        Public Property Y As Double = 0
        Public Property OSize As New Size(1024, 1024)
        Public Property Nsize As New Size(100, 100)
        Public Property Mpoint As New Windows.Point(0, 0)

        Public Shadows Function MirX() As String
            X = OSize.Width - X
            ' The radii stay; the mirror turns the arc the other way round.
            XR = -XR
            FL2 = 1 - FL2
            Return reStr()
        End Function
        Public Shadows Function MirY() As String
            Y = OSize.Height - Y
            XR = -XR
            FL2 = 1 - FL2
            Return reStr()
        End Function
        ''' <summary>
        ''' RX scales with the width ratio and RY with the height ratio; the rotation and both flags
        ''' are left as they are.
        ''' </summary>
        Public Shadows Function Zoom() As String
            RX = Nsize.Width / OSize.Width * RX
            X = Nsize.Width / OSize.Width * X
            Y = Nsize.Height / OSize.Height * Y
            RY = Nsize.Height / OSize.Height * RY
            Return reStr()
        End Function
        Public Shadows Function Move() As String
            ' Only the end point moves; the radii and rotation do not depend on position.
            X = X + Mpoint.X
            Y = Y + Mpoint.Y
            Return reStr()
        End Function
        Private Shadows Function reStr() As String
            ' A mirror negates XR and flips the sweep flag; the large-arc flag never changes.
            Return FormattableString.Invariant($"{Key} {RX} {RY} {XR} {FL1} {FL2} {X} {Y}")
        End Function

        Public Sub New(ByVal cmd As Act)
            Key = "A"
            Key = cmd.Key
            RX = cmd.Arr(0)
            RY = cmd.Arr(1)
            XR = cmd.Arr(2)
            ' CInt rounds each flag to a whole number, so 0.4 gives 0 and 0.6 gives 1, although
            ' the value is stored as a Double.
            FL1 = CInt(cmd.Arr(3))
            FL2 = CInt(cmd.Arr(4))
            X = cmd.Arr(5)
            Y = cmd.Arr(6)
        End Sub
    End Class
    'C/c x1 y1, x2 y2, ex ey
    Private Class C
        Private Key As String
        'C x1 y1, x2 y2, ex ey
        Public Property X1 As Double = 0
        Public Property Y1 As Double = 0
        Public Property X2 As Double = 0
        Public Property Y2 As Double = 0
        Public Property ENDX As Double = 0
        Public Property ENDY As Double = 0
        Public Property OSize As New Size(1024, 1024)
        Public Property Nsize As New Size(100, 100)
        Public Property Mpoint As New Windows.Point(0, 0)

        ''' <summary>
        ''' Both control points and the end point are reflected, so the curve's shape mirrors
        ''' exactly.
        ''' </summary>
        Public Shadows Function MirX() As String
            X1 = OSize.Width - X1
            X2 = OSize.Width - X2
            ENDX = OSize.Width - ENDX
            Return reStr()
        End Function
        Public Shadows Function MirY() As String
            Y1 = OSize.Height - Y1
            Y2 = OSize.Height - Y2
            ENDY = OSize.Height - ENDY
            Return reStr()
        End Function
        ''' <summary>
        ''' All three points take the same per-axis ratio, so the curve scales as a whole.
        ''' </summary>
        Public Shadows Function Zoom() As String
            X1 = Nsize.Width / OSize.Width * X1
            Y1 = Nsize.Height / OSize.Height * Y1
            X2 = Nsize.Width / OSize.Width * X2
            Y2 = Nsize.Height / OSize.Height * Y2
            ENDX = Nsize.Width / OSize.Width * ENDX
            ENDY = Nsize.Height / OSize.Height * ENDY
            Return reStr()
        End Function
        ''' <summary>
        ''' Every point gets the same offset, which keeps the curve's shape.
        ''' </summary>
        Public Shadows Function Move() As String
            X1 = X1 + Mpoint.X
            Y1 = Y1 + Mpoint.Y
            X2 = X2 + Mpoint.X
            Y2 = Y2 + Mpoint.Y
            ENDX = ENDX + Mpoint.X
            ENDY = ENDY + Mpoint.Y
            Return reStr()
        End Function
        Private Shadows Function reStr() As String
            Return FormattableString.Invariant($"{Key} {X1} {Y1} {X2} {Y2} {ENDX} {ENDY}")
        End Function

        Public Sub New(ByVal cmd As Act)
            Key = "C"
            Key = cmd.Key
            X1 = cmd.Arr(0)
            Y1 = cmd.Arr(1)
            X2 = cmd.Arr(2)
            Y2 = cmd.Arr(3)
            ENDX = cmd.Arr(4)
            ENDY = cmd.Arr(5)
        End Sub
    End Class
    'S/s X2 Y2 EX EY
    Private Class S
        Private Key As String
        'X2 Y2 EX EY
        Public Property X2 As Double = 0
        Public Property Y2 As Double = 0
        Public Property EX As Double = 0
        Public Property EY As Double = 0
        Public Property OSize As New Size(1024, 1024)
        Public Property Nsize As New Size(100, 100)
        Public Property Mpoint As New Windows.Point(0, 0)

        ''' <summary>
        ''' An S command stores only its second control point and end point; the first control point
        ''' is the reflection of the previous command's, so transforming these two is enough.
        ''' </summary>
        Public Shadows Function MirX() As String
            X2 = OSize.Width - X2
            EX = OSize.Width - EX
            Return reStr()
        End Function
        Public Shadows Function MirY() As String
            Y2 = OSize.Height - Y2
            EY = OSize.Height - EY
            Return reStr()
        End Function
        Public Shadows Function Zoom() As String
            X2 = Nsize.Width / OSize.Width * X2
            Y2 = Nsize.Height / OSize.Height * Y2
            EX = Nsize.Width / OSize.Width * EX
            EY = Nsize.Height / OSize.Height * EY
            Return reStr()
        End Function
        Public Shadows Function Move() As String
            X2 = X2 + Mpoint.X
            Y2 = Y2 + Mpoint.Y
            EX = EX + Mpoint.X
            EY = EY + Mpoint.Y
            Return reStr()
        End Function
        Private Shadows Function reStr() As String
            Return FormattableString.Invariant($"{Key} {X2} {Y2} {EX} {EY}")
        End Function

        Public Sub New(ByVal cmd As Act)
            Key = "S"
            Key = cmd.Key
            X2 = cmd.Arr(0)
            Y2 = cmd.Arr(1)
            EX = cmd.Arr(2)
            EY = cmd.Arr(3)
        End Sub
    End Class
    'Q/q x y ex ey
    Private Class Q
        ''' <summary>
        ''' The first pair is the control point and the second is the end point; every transform
        ''' treats both alike.
        ''' </summary>
        Private Key As String
        Public Property X As Double = 0
        Public Property Y As Double = 0
        Public Property EX As Double = 0
        Public Property EY As Double = 0
        Public Property OSize As New Size(1024, 1024)
        Public Property Nsize As New Size(100, 100)
        Public Property Mpoint As New Windows.Point(0, 0)

        Public Shadows Function MirX() As String
            X = OSize.Width - X
            EX = OSize.Width - EX
            Return reStr()
        End Function
        Public Shadows Function MirY() As String
            Y = OSize.Height - Y
            EY = OSize.Height - EY
            Return reStr()
        End Function
        Public Shadows Function Zoom() As String
            X = Nsize.Width / OSize.Width * X
            Y = Nsize.Height / OSize.Height * Y
            EX = Nsize.Width / OSize.Width * EX
            EY = Nsize.Height / OSize.Height * EY
            Return reStr()
        End Function
        ''' <summary>
        ''' Shifting the control point and the end point together moves the curve without changing
        ''' its shape.
        ''' </summary>
        Public Shadows Function Move() As String
            X = X + Mpoint.X
            Y = Y + Mpoint.Y
            EX = EX + Mpoint.X
            EY = EY + Mpoint.Y
            Return reStr()
        End Function
        Private Shadows Function reStr() As String
            Return FormattableString.Invariant($"{Key} {X} {Y} {EX} {EY}")
        End Function

        Public Sub New(ByVal cmd As Act)
            Key = "Q"
            Key = cmd.Key
            X = cmd.Arr(0)
            Y = cmd.Arr(1)
            EX = cmd.Arr(2)
            EY = cmd.Arr(3)
        End Sub
    End Class
    'T/t x y
    Private Class T
        Private Key As String
        Public Property X As Double = 0
        Public Property Y As Double = 0
        Public Property OSize As New Size(1024, 1024)
        Public Property Nsize As New Size(100, 100)
        Public Property Mpoint As New Windows.Point(0, 0)

        ''' <summary>
        ''' A T command stores only its end point; its control point is reflected from the previous
        ''' command, so nothing else needs mirroring.
        ''' </summary>
        Public Shadows Function MirX() As String
            X = OSize.Width - X
            Return reStr()
        End Function
        Public Shadows Function MirY() As String
            Y = OSize.Height - Y
            Return reStr()
        End Function
        Public Shadows Function Zoom() As String
            X = Nsize.Width / OSize.Width * X
            Y = Nsize.Height / OSize.Height * Y
            Return reStr()
        End Function
        Public Shadows Function Move() As String
            X = X + Mpoint.X
            Y = Y + Mpoint.Y
            Return reStr()
        End Function
        Private Shadows Function reStr() As String
            Return FormattableString.Invariant($"{Key} {X} {Y}")
        End Function

        ''' <summary>
        ''' An Arr with fewer than two items makes this constructor throw, and Nothing from a bare T
        ''' throws as well.
        ''' </summary>
        Public Sub New(ByVal cmd As Act)
            Key = "T"
            Key = cmd.Key
            X = cmd.Arr(0)
            Y = cmd.Arr(1)
        End Sub
    End Class
#End Region

End Class
End Namespace
