Namespace CyvoTo
    ''' <summary>
    ''' Names a database file: DbPath (relative to the program folder, or absolute) and DbName.
    ''' Type is the kind the caller asks for; SqlHelper serves SQLite.
    ''' </summary>
    Public Class DbClass
        Public Property Type As Integer
        Public Property DbName As String = ""
        Public Property DbPath As String = ""
        ''' <summary>The full path of the database file.</summary>
        Friend ReadOnly Property 文件 As String
            Get
                Return IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, DbPath, DbName)
            End Get
        End Property
    End Class
End Namespace
