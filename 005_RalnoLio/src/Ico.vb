''' <summary>
''' Turns a hex code string into one UTF-16 character: the first two digits form the high byte and
''' the rest the low byte, which Encoding.Unicode reads little-endian.
''' </summary>
Public Class Ico
    Public Shared Function Font(srcText As String) As String
        Dim str As String = srcText
        Dim b() As Byte = New Byte(1) {}
        b(1) = Byte.Parse(Integer.Parse(str.Substring(0, 2), Globalization.NumberStyles.HexNumber).ToString())
        b(0) = Byte.Parse(Integer.Parse(str.Substring(2), Globalization.NumberStyles.HexNumber).ToString())
        Return System.Text.Encoding.Unicode.GetString(b)
    End Function
End Class
