Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Imports CyvoTo
Imports RalnoLio

' What the earlier editions (001, 003) hand the page and this panel holds under no other name.
Partial Public Class MainPanel
    ''' <summary>
    ''' The header, site and page-number texts become the three labels PrimTag lays out, the
    ''' sub-header and footer two more centred under the header and at the foot, and Sign takes them.
    ''' </summary>
    Public WriteOnly Property Footer As Footers
        Set(value As Footers)
            Dim tags = PrimTag()
            tags.Add(New RalnoLio.Label With {.Id = 3, .FontSize = 14, .FFont = 字体, .Point = New Point((Width - value.SuboHeader.Text.Length * 14) / 2, 60)})
            tags.Add(New RalnoLio.Label With {.Id = 4, .FontSize = 14, .FFont = 字体, .Point = New Point((Width - value.PageFooter.Text.Length * 14) / 2, Height - 100)})
            Dim fs = {value.MainHeader, value.PageUrl, value.PageCoder, value.SuboHeader, value.PageFooter}
            For i = 0 To 4
                tags(i).Show = fs(i).IsShow
                tags(i).BackCon = fs(i).Text
                If tags(i).Type <> "RpStr" Then tags(i).Content = fs(i).Text
            Next
            If Sign Is Nothing Then Sign = New 标注
            Sign.Tag = tags
            SetSign()
        End Set
    End Property

    ''' <summary>
    ''' Custom stroke paths: every card of a listed character takes its path as the handwriting vector.
    ''' </summary>
    Public WriteOnly Property Path As List(Of Hanzi)
        Set(value As List(Of Hanzi))
            If value Is Nothing Then Return
            For Each h In value
                For Each c In CardLi.LI.FindAll(Function(x) x.汉字 = h.Han)
                    c.手写 = New 手写字 With {.矢量 = h.Path}
                Next
            Next
        End Set
    End Property

    Public Property Bli As New List(Of Bgpic)

    ''' <summary>
    ''' Draws the shown pictures of Bli, whose files exist, under the layout box, as the background
    ''' window writes them: at XY, Size times the picture's own size, a path under the program
    ''' folder stored as ">>>::…". A picture the page's layers hold (the picture setter's, by 编号) is
    ''' theirs to draw, once, in its own form.
    ''' </summary>
    Public Sub ModiBg()
        背景图.Children.Clear()
        For Each b In Bli
            Dim f = b.Path.Replace(">>>::", AppDomain.CurrentDomain.BaseDirectory)
            If Not b.Show OrElse Not IO.File.Exists(f) OrElse 模组.控件库.Exists(Function(x) x.编号.ToString = b.Name) Then Continue For
            Dim bmp As New BitmapImage(New Uri(IO.Path.GetFullPath(f)))
            Dim w = bmp.Width * b.Size.Width, h = bmp.Height * b.Size.Height
            Dim img As New Image With {.Source = bmp, .Stretch = Stretch.Fill, .Width = w, .Height = h, .Opacity = b.Opc,
                .RenderTransform = New RotateTransform(b.Ran, w / 2, h / 2)}
            Canvas.SetLeft(img, b.XY.X)
            Canvas.SetTop(img, b.XY.Y)
            背景图.Children.Add(img)
        Next
    End Sub
End Class
