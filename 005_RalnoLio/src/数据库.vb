''' <summary>
''' Loads a CyvoTo.Card for a character through Dbconn.GetLite. The second overload also copies 字序,
''' 页码 and the source card's 组号 onto the loaded card before returning it.
''' </summary>
Public Class 数据库

    Shared Function 字卡(字 As String, 编号 As Long) As CyvoTo.Card

        Dim sqlconn As New Dbconn
        Return sqlconn.GetLite("DBCONN::::数据库", 字, 编号, 0, 2)

    End Function

    Shared Function 字卡(C As CyvoTo.Card, 编号 As Long, 字序 As Integer, 页码 As Integer) As CyvoTo.Card
        Dim sqlconn As New Dbconn
        Dim K As CyvoTo.Card = sqlconn.GetLite("DBCONN::::数据库", C.汉字, 编号, 0, 2)
        K.字序 = 字序
        K.页码 = 页码
        K.组号 = C.组号
        Return K

    End Function

End Class
