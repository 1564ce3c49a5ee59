Imports System.Data
Imports Microsoft.Data.Sqlite

Namespace CyvoTo
    ''' <summary>
    ''' Runs SQL on the SQLite file a DbClass names, one connection per call. A missing file is
    ''' created from the schema script beside it (DbName &amp; ".sql", e.g. Lib\rennovex.sql).
    ''' </summary>
    Public Class SqlHelper
        Private ReadOnly 连接串 As String

        Public Sub New(db As DbClass)
            连接串 = New SqliteConnectionStringBuilder With {.DataSource = db.文件}.ToString()
            If Not IO.File.Exists(db.文件) AndAlso IO.File.Exists(db.文件 & ".sql") Then
                ExecuteNonLite(IO.File.ReadAllText(db.文件 & ".sql"), CommandType.Text)
            End If
        End Sub

        ''' <summary>Runs a query and returns its rows; every column is typed Object.</summary>
        Public Function ExecuteLite(sql As String, typ As CommandType) As DataTable
            Dim dt As New DataTable
            Using cn As New SqliteConnection(连接串), cmd = cn.CreateCommand()
                cn.Open()
                cmd.CommandText = sql
                cmd.CommandType = typ
                Using r = cmd.ExecuteReader()
                    For i = 0 To r.FieldCount - 1
                        dt.Columns.Add(r.GetName(i), GetType(Object))
                    Next
                    While r.Read()
                        Dim row(r.FieldCount - 1) As Object
                        r.GetValues(row)
                        dt.Rows.Add(row)
                    End While
                End Using
            End Using
            Return dt
        End Function

        ''' <summary>Runs a statement and returns the number of rows it changed.</summary>
        Public Function ExecuteNonLite(sql As String, typ As CommandType) As Integer
            Using cn As New SqliteConnection(连接串), cmd = cn.CreateCommand()
                cn.Open()
                cmd.CommandText = sql
                cmd.CommandType = typ
                Return cmd.ExecuteNonQuery()
            End Using
        End Function
    End Class
End Namespace
