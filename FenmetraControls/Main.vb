' Written for this project from its callers: the maker's FenmetraControls library can't be had.
' Touches no WPF type, so it runs anywhere.

''' <summary>Plain helpers of the library.</summary>
Public NotInheritable Class Main
    ''' <summary>Turns an icon code of 4 to 6 hex digits ("F13F") into its character in the icon font; other
    ''' text comes back as it is, so a character already turned or a plain word passes.</summary>
    Public Shared Function 图标输入(代码 As String) As String
        Dim n As Integer
        If 代码 Is Nothing OrElse 代码.Length < 4 OrElse 代码.Length > 6 Then Return 代码
        If Not Integer.TryParse(代码, Globalization.NumberStyles.AllowHexSpecifier, Nothing, n) Then Return 代码
        If n > &H10FFFF OrElse (n >= &HD800 AndAlso n <= &HDFFF) Then Return 代码
        Return Char.ConvertFromUtf32(n)
    End Function
End Class
