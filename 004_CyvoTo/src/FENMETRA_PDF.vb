' Builds PDF files with iTextSharp from a class that holds a page size (A4 by default), a list of
' Pimg images and a suggested file name. Every export method asks for a target path through a WPF
' SaveFileDialog and does nothing unless it returns True; it then creates a Document, binds a
' PdfWriter to a new FileStream, calls Open, adds content and calls Close. LiToPDF is the one that
' consumes Ilist, stretching each image over a full page. ReadPdf instead reads an existing PDF
' and places four of its pages on each output page; the other methods write sample text, metadata,
' page breaks, a centred image or a table.
Imports iTextSharp
Imports iTextSharp.text
Imports iTextSharp.text.pdf
Imports System.IO
Namespace CyvoTo
Public Class FENMETRA_PDF
    Public Property Psize As Rectangle
    Public Property Ilist As List(Of Pimg)
    Public Property Fname As String

    Sub New()
        Psize = PageSize.A4
        Ilist = New List(Of Pimg)
        ' Format uses "hh", a 12-hour clock, so 1 AM and 1 PM give the same digits; the result of
        ' 替换.真随机(99, 0) is appended. ImageDirect offers this value as its suggested file name.
        Fname = "易字帖" & Format(Now, "MMddhhmmss") & 替换.真随机(99, 0)
    End Sub
    Private Sub CreatePdf() '基础方法，创建PDF文档
        '创建一个PDF文档
        Dim Fname As String = String.Empty
        Dim savefile As New Microsoft.Win32.SaveFileDialog()
        savefile.FileName = "我的第一个PDF" & Format(Now, "yyyyMMdd")
        savefile.DefaultExt = ".pdf"
        savefile.Filter = "Text documents (.pdf)|*.pdf"
        Dim bresult = savefile.ShowDialog()
        ' ShowDialog returns a nullable Boolean, and the comparison is not True for Cancel (False)
        ' or Nothing, so no file is created in those cases.
        If (bresult = True) Then
            Fname = savefile.FileName
            ' Create document example from the user guide.
            Dim doc As New Document()
            ' The writer must be bound before Open so that content reaches the stream;
            ' FileMode.Create overwrites an existing file.
            PdfWriter.GetInstance(doc, New FileStream(Fname, FileMode.Create))
            doc.Open()
            Dim p1 As New Paragraph("Hello World")
            doc.Add(p1)
            doc.Close()
        End If
    End Sub
    Private Sub CreatePdfSetInfo() '创建一个PDF文档并设置其参数
        Dim Fname As String = String.Empty
        Dim savefile As New Microsoft.Win32.SaveFileDialog()
        savefile.FileName = "我的第一个PDF"
        savefile.DefaultExt = ".pdf"
        savefile.Filter = "Text documents (.pdf)|*.pdf"
        Dim bresult = savefile.ShowDialog()
        If (bresult = True) Then
            Fname = savefile.FileName
            ' Page of 216 x 716 points, which at 72 points per inch is 3 inches wide; the
            ' background colour is applied to every page.
            Dim rec = New Rectangle(216.0F, 716.0F)
            rec.BackgroundColor = New BaseColor(255, 255, 222)
            ' Margins are left 36, right 72, top 108 and bottom 180, leaving a text area of
            ' 216-36-72 = 108 points by 716-108-180 = 428 points.
            Dim doc As New Document(rec, 36.0F, 72.0F, 108.0F, 180.0F)
            ' Create document example with Info
            ' Set some info for the metadata
            PdfWriter.GetInstance(doc, New FileStream(Fname, FileMode.Create))
            ' All metadata calls come before Open, the same order LiToPDF keeps.
            doc.AddTitle("PDFInfo")
            doc.AddSubject("Demo of PDFInfo")
            doc.AddKeywords("Info, PDF, Demo")
            doc.AddCreator("SetPdfInfoDemo")
            doc.AddAuthor("示例作者")

            ' Open the doc and add some content
            doc.Open()
            ' 0 To 4 is inclusive, so five paragraphs are added; in a 108-point-wide column each
            ' wraps over many lines.
            For i As Integer = 0 To 4
                doc.Add(New Paragraph("Hello World! Hello People! Hello Sky! Hello Sun! Hello Moon! Hello Stars!"))
            Next

            ' Close the doc
            doc.Close()
        End If
    End Sub
    Private Sub CreateNewPdfPage() '创建多页PDF文档
        Dim Fname As String = String.Empty
        Dim savefile As New Microsoft.Win32.SaveFileDialog()
        savefile.FileName = "创建多个Pdf新页"
        savefile.DefaultExt = ".pdf"
        savefile.Filter = "Text documents (.pdf)|*.pdf"
        Dim bresult = savefile.ShowDialog()
        If (bresult = True) Then
            Fname = savefile.FileName
            ' step 1: creation of a document-object
            Dim doc As New Document(New Rectangle(100, 100))
            PdfWriter.GetInstance(doc, New FileStream(Fname, FileMode.Create))
            doc.Open()
            doc.Add(New Paragraph("PDF1, PDF1, PDF1, PDF1, PDF1"))
            doc.Add(New Paragraph("PDF1, PDF1, PDF1, PDF1, PDF1"))
            doc.Add(New Paragraph("PDF1, PDF1, PDF1, PDF1, PDF1"))
            doc.Add(New Paragraph("PDF1, PDF1, PDF1, PDF1, PDF1"))
            doc.NewPage()
            doc.Add(New Paragraph("PDF2, PDF2, PDF2, PDF2, PDF2"))
            doc.Add(New Paragraph("PDF2, PDF2, PDF2, PDF2, PDF2"))
            doc.Add(New Paragraph("PDF2, PDF2, PDF2, PDF2, PDF2"))
            doc.Add(New Paragraph("PDF2, PDF2, PDF2, PDF2, PDF2"))
            doc.Add(New Paragraph("PDF2, PDF2, PDF2, PDF2, PDF2"))
            doc.Add(New Paragraph("PDF2, PDF2, PDF2, PDF2, PDF2"))

            doc.NewPage()
            doc.Add(New Paragraph("PDF3, PDF3, PDF3, PDF3, PDF3"))
            doc.Add(New Paragraph("PDF3, PDF3, PDF3, PDF3, PDF3"))
            doc.Add(New Paragraph("PDF3, PDF3, PDF3, PDF3, PDF3"))
            doc.Add(New Paragraph("PDF3, PDF3, PDF3, PDF3, PDF3"))

            ' Only the page-number counter is reset, so the page after the next NewPage is counted
            ' from the start again; pages already written stay in the file.
            doc.ResetPageCount()

            doc.NewPage()
            doc.Add(New Paragraph("PDF4, PDF4, PDF4, PDF4, PDF4"))
            doc.Add(New Paragraph("PDF4, PDF4, PDF4, PDF4, PDF4"))
            doc.Add(New Paragraph("PDF4, PDF4, PDF4, PDF4, PDF4"))
            doc.Add(New Paragraph("PDF4, PDF4, PDF4, PDF4, PDF4"))

            doc.Close()
        End If
    End Sub
    Public Sub ImageDirect() '设置了Image的AbsolutePosition
        Dim source As String = AppDomain.CurrentDomain.BaseDirectory & "Image\1.jpg"   ' path to the source of the image
        Dim Fname As String = String.Empty
        Dim savefile As New Microsoft.Win32.SaveFileDialog()
        ' Me.Fname is the class property, because the local Fname hides it.
        savefile.FileName = Me.Fname
        savefile.DefaultExt = ".pdf"
        savefile.Filter = "Text documents (.pdf)|*.pdf"
        Dim bresult = savefile.ShowDialog()
        If (bresult = True) Then
            Fname = savefile.FileName
            ' Step 1-Create Document  
            Dim doc As New Document(Psize)

            ' Step 2 - Set up a writer
            Dim writer As PdfWriter = PdfWriter.GetInstance(doc, New FileStream(Fname, FileMode.Create))

            ' Step 3-Open the document  
            doc.Open()
            Dim img As iTextSharp.text.Image = iTextSharp.text.Image.GetInstance(source)
            ' The offsets centre the image; for A4 (595 x 842) and a 395 x 442 image the
            ' lower-left corner lands at (100, 200), since PDF coordinates start at the bottom
            ' left.
            img.SetAbsolutePosition((Psize.Width - img.ScaledWidth) / 2, (Psize.Height - img.ScaledHeight) / 2)
            ' DirectContent draws at absolute coordinates, outside the margin-based text flow.
            writer.DirectContent.AddImage(img)
            doc.NewPage()

            ' Step 4 - Close the Document  
            doc.Close()
        End If
    End Sub

    ''' <summary>
    ''' Holds one image with an Id that starts at -1.
    ''' </summary>
    Public Class PImage
        Public Property Id As Integer = -1
        Public Property Img As iTextSharp.text.Image
        Sub New(i As iTextSharp.text.Image)
            Img = i
        End Sub
    End Class
    Public Sub LiToPDF() '将字帖转为PDF文档的方法
        Dim Fname As String = String.Empty
        Dim savefile As New Microsoft.Win32.SaveFileDialog()
        ' The name is computed afresh at call time rather than read from Me.Fname.
        savefile.FileName = "易字帖" & Format(Now, "MMddhhmmss") & 替换.真随机(99, 0)
        savefile.DefaultExt = ".pdf"
        savefile.Filter = "字帖 (.pdf)|*.pdf"
        savefile.InitialDirectory = AppDomain.CurrentDomain.BaseDirectory & "我的字帖"
        Dim bresult = savefile.ShowDialog()
        If (bresult = True) Then
            Fname = savefile.FileName
            ' Step 1-Create Document  
            Dim doc As New Document(Psize)

            ' Step 2 - Set up a writer
            Dim fs As New FileStream(Fname, FileMode.Create)
            Dim writer As PdfWriter = PdfWriter.GetInstance(doc, fs)


            ' Step 3-Open the document  
            doc.AddTitle("《易字帖》专业的字帖制作设计软件")
            doc.AddSubject("本字帖由《易字帖》制作生成")
            doc.AddKeywords("易字帖, 字帖设计, 字帖制作")
            doc.AddCreator("示例工作室")
            doc.AddAuthor("示例作者")
            doc.Open()

            ' With an empty Ilist nothing is drawn, and closing a document with no pages makes
            ' iTextSharp throw; the Finally still disposes the stream.
            For i As Integer = 0 To Ilist.Count - 1
                Dim img As iTextSharp.text.Image = Ilist.Item(i).img
                ' ScaleAbsolute stretches to exactly the page size, ignoring aspect ratio, and
                ' changes the image object held in Ilist, so the scaling persists after export.
                img.ScaleAbsolute(Psize.Width, Psize.Height)
                img.SetAbsolutePosition(0, 0)
                writer.DirectContent.AddImage(img)
                ' One image per page: NewPage starts the next page before the following image is
                ' drawn.
                doc.NewPage()
            Next
            ' Step 4 - Close the Document  
            Try
                doc.Close()
            Finally
                fs.Dispose()
            End Try
        End If
    End Sub
    Private Sub ReadPdf()
        Console.WriteLine("读取PDF文档")
        Dim read As PdfReader = Nothing
        Dim fs As FileStream = Nothing
        Try
            read = New PdfReader("D:\技术文档\sj\C#线程参考手册.pdf")

            Dim n As Integer = read.NumberOfPages  '获取总页数
            Dim rect As Rectangle = read.GetPageSize(1)  '获取第一页的页面大小
            Dim wid As Single = rect.Width
            Dim hei As Single = rect.Height
            ' Output pages use the size of input page 1; every later input page is drawn with the
            ' same scale and offsets whatever its own size.
            Dim doc As Document = New Document(rect, 50, 50, 50, 50)
            fs = New FileStream("C:\Read.pdf", FileMode.Create)
            Dim writer As PdfWriter = PdfWriter.GetInstance(doc, fs)
            doc.Open()

            Dim cb As PdfContentByte = writer.DirectContent

            '下面的代码将一页分成 2 * 2 个区域进行输出
            '储存循环变量
            Dim currentPage As Integer = 0
            ' currentPage counts input pages consumed (1-based once incremented); outputPage
            ' counts sheets written.
            Dim outputPage As Integer = 0
            Console.WriteLine("一共有 " & n & " 页.")
            While currentPage < n
                'New page
                doc.NewPage()
                outputPage += 1
                currentPage += 1

                Dim page As PdfImportedPage = writer.GetImportedPage(read, currentPage)
                ' The matrix (0.5, 0, 0, 0.5, x, y) halves the page and moves it; (0, hei/2) is
                ' the top-left quadrant, and the following calls use top-right (wid/2, hei/2),
                ' bottom-left (0, 0) and bottom-right (wid/2, 0).
                cb.AddTemplate(page, 0.5, 0, 0, 0.5, 0, hei / 2)
                Console.WriteLine("处理第 " & currentPage & " 页")

                ' Each guard stops once the input is used up, so the last sheet may leave
                ' quadrants empty.
                If currentPage < n Then
                    currentPage += 1
                    Dim page2 As PdfImportedPage = writer.GetImportedPage(read, currentPage)
                    cb.AddTemplate(page2, 0.5, 0, 0, 0.5, wid / 2, hei / 2)
                    Console.WriteLine("处理第 " & currentPage & " 页")
                End If
                '第三页
                If currentPage < n Then
                    currentPage += 1

                    Dim page3 As PdfImportedPage = writer.GetImportedPage(read, currentPage)
                    cb.AddTemplate(page3, 0.5, 0, 0, 0.5, 0, 0)
                    Console.WriteLine("处理第 " & currentPage & " 页")
                End If
                '第四页
                If currentPage < n Then
                    currentPage += 1
                    Dim page4 As PdfImportedPage = writer.GetImportedPage(read, currentPage)
                    cb.AddTemplate(page4, 0.5, 0, 0, 0.5, wid / 2, 0)
                    Console.WriteLine("处理第 " & currentPage & " 页")
                End If

                '绘制一条红色分割线
                cb.SetRGBColorStroke(255, 0, 0) '红色
                cb.MoveTo(0, hei / 2) '起点
                cb.LineTo(wid, hei / 2) '终点
                cb.Stroke() '画线

                '与上面相同，绘制一条竖的中线做分割
                cb.MoveTo(wid / 2, hei)
                cb.LineTo(wid / 2, 0)
                cb.Stroke()

                Dim font As BaseFont = BaseFont.CreateFont(BaseFont.HELVETICA, BaseFont.CP1252, BaseFont.NOT_EMBEDDED)
                cb.BeginText()
                cb.SetFontAndSize(font, 14)
                ' The total is ceiling(n / 4): for n = 10, 10 \ 4 = 2 plus 1 for the remainder 2
                ' gives 3 sheets. The label is centred at x = wid/2, 40 points above the bottom.
                cb.ShowTextAligned(PdfContentByte.ALIGN_CENTER, "page " & outputPage & " of " & (n \ 4 + If((n Mod 4) > 0, 1, 0)), wid / 2, 40, 0)
                cb.EndText()

            End While

            ' Any exception from reading or writing is caught below and written to standard error;
            ' the Finally block then disposes the output stream and closes the reader.
            doc.Close()
        Catch ex As Exception
            Console.Error.WriteLine(ex.Message)
            Console.Error.WriteLine(ex.StackTrace)
        Finally
            If fs IsNot Nothing Then fs.Dispose()
            If read IsNot Nothing Then read.Close()
        End Try
    End Sub
    Public Sub CreateFirstTable()
        Dim source As String = AppDomain.CurrentDomain.BaseDirectory & "Image\1.pm"   ' path to the source of the image
        Dim Fname As String = String.Empty
        Dim savefile As New Microsoft.Win32.SaveFileDialog()
        savefile.FileName = "我的第一个PDF"
        savefile.DefaultExt = ".pdf"
        savefile.Filter = "Text documents (.pdf)|*.pdf"
        Dim bresult = savefile.ShowDialog()
        If (bresult = True) Then
            Fname = savefile.FileName
            ' Step 1-Create Document  
            Dim doc As New Document()
            ' Step 2 - Set up a writer
            Dim writer As PdfWriter = PdfWriter.GetInstance(doc, New FileStream(Fname, FileMode.Create))

            ' Step 3-Open the document  
            doc.Open()

            ' Step 4-Draw the table
            Dim table As PdfPTable = New PdfPTable(3)
            Dim cell As PdfPCell = New PdfPCell(New Phrase("Cell with colspan 3"))
            cell.Colspan = 3
            table.AddCell(cell)
            ' Traced layout: row 1 is the colspan-3 cell; row 2 is the rowspan cell in column 1,
            ' then "row 1" cells in columns 2-3; row 3 has column 1 taken by the rowspan, so the
            ' "row 2" cells fill columns 2-3.
            cell = New PdfPCell(New Phrase("Cell with rowspan 2"))
            cell.Rowspan = 2
            table.AddCell(cell)
            table.AddCell("row 1; cell 1")
            table.AddCell("row 1; cell 2")
            table.AddCell("row 2; cell 1")
            table.AddCell("row 2; cell 2")
            ' Unlike the image methods, the table goes through the document flow and so respects
            ' the default margins.
            doc.Add(table)

            ' Step 5 - Close the Document  
            doc.Close()
        End If
    End Sub

End Class
End Namespace
