' Lays bitmaps into a WPF FlowDocument, one padding-free paragraph per bitmap, each holding a
' centred figure that wraps an Image.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports CyvoTo

Public Class ImageRender
    Implements ImgDocumentRenderer


    Sub Render(ByVal doc As FlowDocument, ByVal data As List(Of System.Drawing.Bitmap)) Implements ImgDocumentRenderer.Render
        ' Blocks go to the element named "FlowDocument" in doc's name scope, which is not
        ' necessarily doc itself.
        Dim flowDocument As FlowDocument = doc.FindName("FlowDocument")
        For i As Integer = 0 To data.Count - 1
            Dim myFigure As New Figure(New BlockUIContainer(New Image() With {
              .Source = BitMapUtilities.ToImageSource(data(i)),
              .Height = doc.PageHeight - 5,
              .Margin = New Thickness(1)
                                                              }))
            myFigure.Margin = New Thickness(1)
            myFigure.VerticalAnchor = FigureVerticalAnchor.ContentCenter
            Dim myParagraph As New Paragraph(myFigure)
            myParagraph.Padding = New Thickness(0)
            flowDocument.Blocks.Add(myParagraph)
        Next
    End Sub

    ''' <summary>
    ''' The same layout, from each Pimg's bitmap.
    ''' </summary>
    Sub Render(ByVal doc As FlowDocument, ByVal data As List(Of Pimg)) Implements ImgDocumentRenderer.Render
        Render(doc, data.Select(Function(x) x.Btm).ToList())
    End Sub
End Class
