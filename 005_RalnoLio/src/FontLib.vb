' Shares two font families across the application, both loaded from the same embedded font.
Imports System.Windows.Media
Public Class FontLib
    ''' <summary>
    ''' Both fields load the first family found in 笔画.ttf; FirstOrDefault leaves them Nothing if
    ''' there is none.
    ''' </summary>
    Private Shared _数字 As FontFamily = Fonts.GetFontFamilies(New Uri("pack://application:,,,/RalnoLio;component/Resources/笔画.ttf")).FirstOrDefault()
    Public Shared Property 数字 As FontFamily
        Get
            Return _数字
        End Get
        Set(value As FontFamily)
            _数字 = value
        End Set
    End Property
    Private Shared _笔画 As FontFamily = Fonts.GetFontFamilies(New Uri("pack://application:,,,/RalnoLio;component/Resources/笔画.ttf")).FirstOrDefault()
    Public Shared Property 笔画 As FontFamily
        Get
            Return _笔画
        End Get
        Set(value As FontFamily)
            _笔画 = value
        End Set
    End Property
End Class
