Partial Class CpBox
End Class
