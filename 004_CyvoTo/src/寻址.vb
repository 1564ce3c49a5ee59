' Converts file paths between absolute form and marker-based relative form, and locates the PNG
' files stored per character under the Fonts folder of the application base directory. The marker
' ">>>::" stands for the base directory written with forward slashes (or as-is, in 相对地址). The
' marker ":::>>" stands for the base directory with doubled backslashes. The nested classes 手写,
' 解析, 散点 and 笔势 each pick one PNG from their own subfolder by 字序 and read its content. 手写, 解析 and
' 散点 hand that content to listeners through an event raised by 获取.
Namespace CyvoTo
Public Class 寻址
    ''' <summary>
    ''' Level 1 turns "C:\App\" into "C:/App/"; any other level turns it into "C:\\App\\", the form
    ''' the base directory takes in text where backslashes are doubled.
    ''' </summary>
    Private Shared Function 地址转义(ByVal s As String, ByVal 层级 As Integer) As String
        Return IIf(层级 = 1, Replace(s, "\", "/"), Replace(s, "\", "\\"))
    End Function
    ''' <summary>
    ''' Returns the path with the base directory replaced by a marker, matching both escaped
    ''' spellings, for storage independent of install location.
    ''' </summary>
    Public Shared Function 转相对(ByVal 目录 As String)
        目录 = 目录.Replace("D:\VS2017\WPF\易字帖\易字帖\bin\Release", ">>>::")
        ' The forward-slash form maps to ">>>::" and the doubled-backslash form maps to ":::>>",
        ' so 转绝对 can restore each one in its original spelling.
        Return Replace(Replace(目录, 地址转义(AppDomain.CurrentDomain.BaseDirectory(), 1), ">>>::"), 地址转义(AppDomain.CurrentDomain.BaseDirectory(), 2), ":::>>")
    End Function
    ''' <summary>
    ''' This is the inverse of 转相对, so a round trip returns the escaped spelling that was replaced,
    ''' not a raw backslash path.
    ''' </summary>
    Public Shared Function 转绝对(ByVal 目录 As String)
        Return Replace(目录.Replace(">>>::", 地址转义(AppDomain.CurrentDomain.BaseDirectory(), 1)), ":::>>", 地址转义(AppDomain.CurrentDomain.BaseDirectory(), 2))
    End Function
    ''' <summary>
    ''' Unlike 转相对, this matches the base directory with its native backslashes and uses only the
    ''' "&gt;&gt;&gt;::" marker.
    ''' </summary>
    Public Shared Function 相对地址(ByVal 目录 As String)
        目录 = 目录.Replace("D:\VS2017\WPF\易字帖\易字帖\bin\Release", ">>>::")
        Return Replace(目录, AppDomain.CurrentDomain.BaseDirectory(), ">>>::")
    End Function
    ''' <summary>
    ''' The fixed directory is mapped to the marker first, so paths recorded under it also resolve
    ''' to the current base directory.
    ''' </summary>
    Public Shared Function 绝对地址(ByVal 目录 As String)
        目录 = 目录.Replace("D:\VS2017\WPF\易字帖\易字帖\bin\Release", ">>>::")
        Return 目录.Replace(">>>::", AppDomain.CurrentDomain.BaseDirectory())
    End Function
    ''' <summary>
    ''' Picks a handwritten-character PNG for 汉字 and returns its decrypted content together with its
    ''' path.
    ''' </summary>
    Public Class 手写
        Property 编号 As Long = 1
        Property 字码 As Integer = 26131
        Property 汉字 As String = "易"
        Property 字序 As Integer = 1
        Event ReShouXie(id As Integer, Sx As 手写字)
        ''' <summary>
        ''' Listeners receive the current 编号 alongside the result, so callers running several
        ''' lookups can match replies to requests.
        ''' </summary>
        Sub 获取()
            RaiseEvent ReShouXie(编号, 详情())
        End Sub
        ''' <summary>获取 in the WaitCallback form, for the thread pool.</summary>
        Sub LoadSx(state As Object)
            获取()
        End Sub
        Function 图像() As String
            Return 序号(字序)
        End Function
        ''' <summary>
        ''' Any failure is logged and a 手写字 is still returned, with 矢量 left unset and possibly 图像
        ''' unset too.
        ''' </summary>
        Function 详情() As 手写字
            Dim Sx As New 手写字
            Try
                Sx.图像 = 序号(字序)
                If Sx.图像 <> "" Then
                    ' The string read from the PNG by EXIF.Img.读PNG is decrypted, and the result
                    ' becomes the vector data.
                    Dim des As New MyDes, MM As String = des.decrypt(EXIF.Img.读PNG(Sx.图像), MyDes.编码类型.默认)
                    Sx.矢量 = MM
                End If
            Catch ex As Exception
                Tlog.输出(ex)
            End Try
            Return Sx
        End Function
        ''' <summary>
        ''' If P is empty, the newest file by list order is used, namely the last PNG under
        ''' Fonts\手写字\字.
        ''' </summary>
        Shared Function 详情(P As String, 字 As String) As String
            Dim 数据 As String = ""
            Try
                ' An empty P with no PNGs in the folder leaves P empty, so the method returns "".
                If P = "" Then
                    Dim 路径 = AppDomain.CurrentDomain.BaseDirectory() & "Fonts\手写字\" & 字
                    Dim ff As New Ford
                    Dim fl = ff.GetAllFF(路径, True)
                    Dim fa = fl.FindAll(Function(x As IO.FileInfo) x.Extension = ".png")
                    If fa.Count > 0 Then
                        P = fa.Last.FullName
                    Else
                        P = ""
                    End If
                End If
                ' P may be stored in marker form, so it is made absolute before reading.
                If P <> "" Then
                    P = 转绝对(P)
                    Dim des As New MyDes, MM As String = des.decrypt(EXIF.Img.读PNG(P), MyDes.编码类型.默认)
                    数据 = MM
                End If
            Catch ex As Exception
                Tlog.输出(ex)
            End Try
            Return 数据
        End Function
        ''' <summary>
        ''' i is a zero-based index into the PNG list. With 3 files, i=1 gives the second file,
        ''' while i=5 gives the built path ...\汉字\5.png, which may not exist. A negative i throws
        ''' inside Item and the catch returns "".
        ''' </summary>
        Private Function 序号(ByVal i As Long) As String
            Dim 返回 As String
            If 汉字.Trim = "" Then
                返回 = ""
            Else
                Try
                    Dim 路径 = AppDomain.CurrentDomain.BaseDirectory() & "Fonts\手写字\" & 汉字
                    Dim ff As New Ford
                    Dim fl = ff.GetAllFF(路径, True)
                    Dim fa = fl.FindAll(Function(x As IO.FileInfo) x.Extension = ".png")
                    ' An index beyond the list yields a name for a new file rather than an error.
                    If i >= fa.Count Then
                        返回 = 路径 & "\" & i & ".png"
                    Else
                        返回 = fa.Item(i).FullName
                    End If
                Catch
                    返回 = ""
                End Try
            End If
            Return 返回
        End Function
    End Class
    ''' <summary>
    ''' Same lookup as 手写, but under Fonts\解析字, and the PNG content is returned without decryption.
    ''' </summary>
    Public Class 解析
        Property 编号 As Long = -1
        Property 字码 As Integer = 26131
        Property 汉字 As String = "易"
        Property 字序 As Integer = 1
        Event 返回数据(编号 As Long, 数据 As 解析字)
        Sub 获取()
            RaiseEvent 返回数据(编号, 详情())
        End Sub
        Function 图像() As String
            Return 序号(字序)
        End Function
        ''' <summary>
        ''' The MyDes instance is created but the data read from the PNG is stored as-is.
        ''' </summary>
        Function 详情() As 解析字
            Dim Sx As New 解析字
            Try
                Sx.图像 = 序号(字序)
                If Sx.图像 <> "" Then
                    Dim des As New MyDes
                    Sx.数据 = EXIF.Img.读PNG(Sx.图像)
                End If
            Catch ex As Exception
                Tlog.输出(ex)
            End Try
            Return Sx
        End Function
        Private Function 序号(ByVal i As Long) As String
            Dim 返回 As String
            If 汉字.Trim = "" Then
                返回 = ""
            Else
                Try
                    Dim 路径 = AppDomain.CurrentDomain.BaseDirectory() & "Fonts\解析字\" & 汉字
                    Dim ff As New Ford
                    Dim fl = ff.GetAllFF(路径, True)
                    Dim fa = fl.FindAll(Function(x As IO.FileInfo) x.Extension = ".png")
                    If i >= fa.Count Then
                        返回 = 路径 & "\" & i & ".png"
                    Else
                        返回 = fa.Item(i).FullName
                    End If
                Catch
                    返回 = ""
                End Try
            End If
            Return 返回
        End Function

    End Class
    ''' <summary>
    ''' Same lookup under Fonts\散点字, returning the raw PNG content in a 散点字.
    ''' </summary>
    Public Class 散点
        Property 编号 As Long = -1
        Property 字码 As Integer = 26131
        Property 汉字 As String = "易"
        Property 字序 As Integer = 1
        Event 返回数据(编号 As Long, 数据 As 散点字)
        Sub 获取()
            RaiseEvent 返回数据(编号, 详情())
        End Sub
        Function 图像() As String
            Return 序号(字序)
        End Function
        Function 详情() As 散点字
            Dim Sx As New 散点字
            Try
                Sx.图像 = 序号(字序)
                If Sx.图像 <> "" Then
                    Sx.数据 = EXIF.Img.读PNG(Sx.图像)
                End If
            Catch ex As Exception
                Tlog.输出(ex)
            End Try
            Return Sx
        End Function
        ''' <summary>
        ''' Exceptions here go to Trace rather than Tlog.
        ''' </summary>
        Private Function 序号(ByVal i As Integer) As String
            Dim 路径 As String
            If 汉字.Trim = "" Then
                路径 = ""
            Else
                Try
                    路径 = AppDomain.CurrentDomain.BaseDirectory() & "Fonts\散点字\" & 汉字
                    Dim ff As New Ford
                    Dim fl = ff.GetAllFF(路径, True)
                    Dim fa = fl.FindAll(Function(x As IO.FileInfo) x.Extension = ".png")
                    ' Because of Math.Abs, with 3 files i=-5 builds ...\-5.png, while i=-1 passes
                    ' the check, throws in Item, and returns "".
                    If Math.Abs(i) >= fa.Count Then
                        路径 = 路径 & "\" & i & ".png"
                    Else
                        路径 = fa.Item(i).FullName
                    End If
                Catch ex As Exception
                    Trace.WriteLine(ex.ToString)
                    路径 = ""
                End Try
            End If
            Return 路径
        End Function
    End Class
    ''' <summary>
    ''' Same lookup under Fonts\笔势区. 获取 raises nothing, so results come only from calling 详情 or 图像
    ''' directly.
    ''' </summary>
    Public Class 笔势
        Property 编号 As Long = -1
        Property 字码 As Integer = 26131
        Property 汉字 As String = "易"
        Property 字序 As Long = 1
        Sub 获取()
        End Sub
        Function 图像() As String
            Return 序号(字序)
        End Function
        ''' <summary>
        ''' The result reuses the 解析字 type, holding the raw PNG content.
        ''' </summary>
        Function 详情() As 解析字
            Dim Sx As New 解析字
            Try
                Sx.图像 = 序号(字序)
                If Sx.图像 <> "" Then
                    Dim des As New MyDes
                    Sx.数据 = EXIF.Img.读PNG(Sx.图像)
                End If
            Catch ex As Exception
                Tlog.输出(ex)
            End Try
            Return Sx
        End Function
        Private Function 序号(ByVal i As Long) As String
            Dim 返回 As String
            If 汉字.Trim = "" Then
                返回 = ""
            Else
                Try
                    Dim 路径 = AppDomain.CurrentDomain.BaseDirectory() & "Fonts\笔势区\" & 汉字
                    Dim ff As New Ford
                    Dim fl = ff.GetAllFF(路径, True)
                    Dim fa = fl.FindAll(Function(x As IO.FileInfo) x.Extension = ".png")
                    If Math.Abs(i) >= fa.Count Then
                        返回 = 路径 & "\" & i & ".png"
                    Else
                        返回 = fa.Item(i).FullName
                    End If
                Catch ex As Exception
                    Trace.WriteLine(ex.ToString)
                    返回 = ""
                End Try
            End If
            Return 返回
        End Function
    End Class
    Public Class 图片
        Inherits 寻址
        ''' <summary>
        ''' Expands only the "&gt;&gt;&gt;::" marker, using the native base directory, so
        ''' ":::&gt;&gt;" paths are not resolved.
        ''' </summary>
        Shared Function 尺寸(ByVal F As String) As System.Windows.Size
            F = F.Replace(">>>::", AppDomain.CurrentDomain.BaseDirectory())
            ' Using disposes the image after the size is read, releasing the file handle.
            Using i As System.Drawing.Image = System.Drawing.Image.FromFile(F)
                Return New System.Windows.Size(i.Width, i.Height)
            End Using
        End Function

    End Class
End Class
End Namespace
