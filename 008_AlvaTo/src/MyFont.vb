' Pairs a display name with a WPF font family, which defaults to Kaiti.
Imports System.Windows.Media

Public Class MyFont
    Public Property Name As String
    Public Property Font As FontFamily = New FontFamily("Kaiti")
End Class
