Imports System.Security.Cryptography

Namespace CyvoTo
Public Class RealRand

  Private ReadOnly csp As RNGCryptoServiceProvider

  Public Sub New()
    csp = New RNGCryptoServiceProvider()
  End Sub

  Public Function [Next](minValue As Integer, maxExclusiveValue As Integer) As Integer
    If minValue >= maxExclusiveValue Then Throw New ArgumentOutOfRangeException("minValue must be lower than maxExclusiveValue")

    ' Long stops the span overflowing: Integer.MinValue to Integer.MaxValue gives 4294967295.
    Dim diff As Long = CLng(maxExclusiveValue) - minValue
    ' Largest multiple of diff within UInteger. Draws at or above it are redrawn so Mod stays
    ' unbiased. For diff 10 this is 4294967290.
    Dim upperBound = (UInteger.MaxValue \ diff) * diff

    Dim ui As UInteger
    Do
      ui = GetRandomUInt()
    Loop While ui >= upperBound

    Return CInt(minValue + (ui Mod diff))
  End Function

  Public Function GetRandomUInt() As UInteger
    Return BitConverter.ToUInt32(GenerateRandomBytes(4), 0)
  End Function

  Private Function GenerateRandomBytes(bytesNumber As Integer) As Byte()
    Dim buffer As Byte() = New Byte(bytesNumber - 1) {}
    csp.GetBytes(buffer)

    Return buffer
  End Function

End Class
End Namespace
