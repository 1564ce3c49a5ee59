' Turns a string of text into an outline path string with WPF. GetPath builds a regular-style,
' regular-weight typeface from a family name and passes it to GetTextPath. GetTextPath lays the
' text out, builds its geometry from the origin, flattens every curve into straight segments and
' returns the geometry's text form.
Imports System.Globalization
Imports System.Windows
Imports System.Windows.Media
Imports System.Windows.Media.Effects

Namespace CyvoTo
Public Class CharPath190816

    ''' <summary>
    ''' 获取文本轮廓路径
    ''' </summary>
    ''' <param name="word">要转换路径的汉字</param>
    ''' <param name="fontFamily">字体名称，例如“微软雅黑”</param>
    ''' <param name="fontSize">字体大小，例如18</param>
    ''' <returns></returns>
    Public Function GetPath(word As String,
                            fontFamily As String,
                            fontSize As Integer) As String

        Dim typeface As Typeface = New Typeface(New FontFamily(fontFamily),
                                  FontStyles.Normal,
                                  FontWeights.Normal,
                                  FontStretches.Normal)

        Return GetTextPath(word, typeface, fontSize)

    End Function


    ''' <summary>
    ''' 获取文本轮廓路径
    ''' </summary>
    ''' <param name="word">要转换路径的汉字</param>
    ''' <param name="typeface">字体，例如:new Typeface("微软雅黑")</param>
    ''' <param name="fontSize">大小，例如:18</param>
    ''' <returns></returns>
    Public Function GetTextPath(word As String,
                                typeface As Typeface,
                               fontSize As Integer) As String

        ' The final 1.0 is pixels per DIP, so fontSize maps directly to geometry units. The
        ' culture and the left-to-right direction are fixed whatever the caller's locale.
        Dim text As FormattedText = New FormattedText(word, New CultureInfo("en-us"),
            FlowDirection.LeftToRight, typeface, fontSize, Brushes.Black, 1.0) ' 第一个1.0，表示分辨率

        Dim pathGeometry = text.BuildGeometry(New Point(0, 0)) '起始位置

        '   Geometry对象名称的解析：https://bbs.csdn.net/topics/330058503
        Dim flatten As PathGeometry = pathGeometry.GetFlattenedPathGeometry() ''拍平，取消曲线。

        ' Because the geometry was flattened, the returned markup holds straight segments rather
        ' than curve commands.
        Return flatten.ToString

    End Function


End Class
End Namespace
