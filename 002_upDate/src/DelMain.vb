'更新前关闭正在运行的主程序，就绪后报 "UP"
Public Class DelMain
    Private Const SoftName As String = "易字帖"
    Public Event ReStag(ByVal b As Boolean, ByVal s As String)
    Public Sub Run()
        Try
            For Each p As Process In Process.GetProcessesByName(SoftName)
                RaiseEvent ReStag(True, "正在关闭" & SoftName)
                p.Kill()
                p.WaitForExit(10000)
            Next
            RaiseEvent ReStag(True, "UP")
        Catch ex As Exception
            RaiseEvent ReStag(False, "请先关闭" & SoftName & "：" & ex.Message)
        End Try
    End Sub
End Class
