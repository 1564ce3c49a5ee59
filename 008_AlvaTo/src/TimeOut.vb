' Counts upward forever, raising Times with the running count every 100 milliseconds; Run never
' returns.
Imports System.Threading.Thread
Public Class TimeOut
    Private Ti As Long = 0
    Public Event Times(i As Long)
    Public Sub Run()
        Do While True
            Ti += 1
            RaiseEvent Times(Ti)
            Sleep(100)
        Loop
    End Sub
End Class
