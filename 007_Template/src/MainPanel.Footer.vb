Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Imports CyvoTo
Imports RalnoLio

' What the earlier editions (001, 003) hand the page and this panel holds under no other name.
Partial Public Class MainPanel
    ''' <summary>
    ''' The header, site and page-number texts become the three labels PrimTag lays out, and Sign
    ''' takes them.
    ''' </summary>
    Public WriteOnly Property Footer As Footers
        Set(value As Footers)
            Dim tags = PrimTag()
            Dim fs = {value.MainHeader, value.PageUrl, value.PageCoder}
            For i = 0 To 2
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
    ''' Draws the shown pictures of Bli, whose files exist, under the layout box.
    ''' </summary>
    Public Sub ModiBg()
        背景图.Children.Clear()
        For Each b In Bli
            If Not b.Show OrElse Not IO.File.Exists(b.Path) Then Continue For
            Dim img As New Image With {.Source = New BitmapImage(New Uri(IO.Path.GetFullPath(b.Path))), .Stretch = Stretch.Fill,
                .Width = b.Size.Width, .Height = b.Size.Height, .Opacity = b.Opc,
                .RenderTransform = New RotateTransform(b.Ran, b.Size.Width / 2, b.Size.Height / 2)}
            Canvas.SetLeft(img, b.坐标.X)
            Canvas.SetTop(img, b.坐标.Y)
            背景图.Children.Add(img)
        Next
    End Sub
End Class
