''' <summary>
''' Pairs a new CyvoTo.Card in C with T, which is set to the local time at construction.
''' </summary>
Public Class 卡
    Property C() As New CyvoTo.Card
    Property T() As DateTime = Now
End Class
