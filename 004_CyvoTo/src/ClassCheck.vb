Imports Newtonsoft.Json
Imports System.IO

Namespace CyvoTo
Public Class FileSCheck
    Public Property Name As String = ""
    Public Property Check As String = ""
End Class
Public Class CheckClass
    Private MyMd As New id
    ''' <summary>
    ''' Carries the name of each listed file whose check value differs, then the text CheckOver once
    ''' checking ends.
    ''' </summary>
    Public Event ReCheck(c As String)

    Public Overloads Sub Over()
        RaiseEvent ReCheck("CheckOver")
    End Sub
    Public Overloads Sub run()
        Try
            ' Elite is split on the bar, e.g. "a.dll|b.exe" gives indices 0 and 1; _Elite, _File
            ' and _CHeck are the backing fields of the properties below.
            Dim vFile As Array = Split(_Elite, "|")
            Dim vList As New List(Of FileSCheck)
            Dim jsonReader As New MyJson With {.Path = _File, .Obj = vList, .Key = MyMd.Md5F(_CHeck)}
            ' The manifest at File is read through MyJson, with the Md5F value of Check as key,
            ' and the parsed list replaces the empty one.
            vList = JsonConvert.DeserializeObject(Of List(Of FileSCheck))(jsonReader.ReadJsonD)
            Dim i As Integer = 0
            For i = 0 To UBound(vFile)
                Try
                    Dim vFileName As String = vFile(i)
                    ' Each name is resolved against the application's base directory before its
                    ' check value is computed.
                    Dim vFilePath As String = AppDomain.CurrentDomain.BaseDirectory & vFile(i)
                    Dim iMd5 As String = MyMd.Md5F(vFilePath)
                    '获取校验值
                    If vList.Find(Function(x) x.Name = vFileName).Check <> iMd5 Then
                        RaiseEvent ReCheck(vFileName)
                        Continue For
                    End If
                Catch ex As Exception
                    Trace.WriteLine(ex.ToString)
                End Try
            Next
            RaiseEvent ReCheck("CheckOver")
        Catch ex As Exception
            ' If the manifest cannot be read, the error is logged and CheckOver is not raised.
            Tlog.WriteLine("FilesCheck>>" & ex.Message.ToString)

        End Try
    End Sub
#Region "属性"
    Public Property Elite As String = ""

    '清单
    Public Property File As String
    '清单存储文件

    Public Property Check As String
    '文件校验值
#End Region
End Class
End Namespace
