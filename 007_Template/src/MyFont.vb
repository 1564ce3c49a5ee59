' Holds a name string alongside a WPF FontFamily; both properties are settable.
Imports System.Windows.Media

Public Class MyFont

    Public Property Name As String
    Public Property Font As FontFamily

End Class
