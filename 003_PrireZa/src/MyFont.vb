' Pairs a display name with a WPF FontFamily, holding no other logic.
Imports System.Windows.Media
Public Class MyFont
   Property Name() As String
   Property Font() As FontFamily
End Class
