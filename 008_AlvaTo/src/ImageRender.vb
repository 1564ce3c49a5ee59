' Renders page images into a WPF FlowDocument, one image per paragraph, from either plain bitmaps
' or CyvoTo.Pimg items whose Btm bitmap is used. Both overloads append to the element named
' "FlowDocument" found inside doc rather than to doc itself, and they keep list order.
Imports System.Drawing
Imports System.Windows
Imports System.Windows.Documents

Public Class ImageRender
    Implements ImgDocumentRenderer

    Public Overloads Sub Render(ByVal doc As FlowDocument, ByVal data As List(Of Bitmap)) Implements ImgDocumentRenderer.Render

        Dim fd As FlowDocument = doc.FindName("FlowDocument")

        For J = 0 To data.Count - 1
            ' Image height is the page height minus 5, so a PageHeight of 1000 gives 995 and each
            ' image fits on one page; the Figure centers it vertically.
            Dim l As New Figure(New BlockUIContainer(New System.Windows.Controls.Image() With {
                .Source = CyvoTo.BitMapUtilities.ToImageSource(data(J)),
            .Height = doc.PageHeight - 5,
            .Margin = New Thickness(1)
            })) With {
               .Margin = New Thickness(1),
                .VerticalAnchor = FigureVerticalAnchor.ContentCenter
               }
            Dim P As New Paragraph(l) With {
                .Padding = New Thickness(0)
            }

            fd.Blocks.Add(P)
        Next

    End Sub


    Public Overloads Sub Render(ByVal doc As FlowDocument, ByVal data As List(Of CyvoTo.Pimg)) Implements ImgDocumentRenderer.Render

        Dim fd As FlowDocument = doc.FindName("FlowDocument")

        For J = 0 To data.Count - 1
            Dim l As New Figure(New BlockUIContainer(New System.Windows.Controls.Image() With {
                .Source = CyvoTo.BitMapUtilities.ToImageSource(data(J).Btm),
            .Height = doc.PageHeight - 5,
            .Margin = New Thickness(1)
            })) With {
               .Margin = New Thickness(1),
                .VerticalAnchor = FigureVerticalAnchor.ContentCenter
               }
            Dim P As New Paragraph(l) With {
                .Padding = New Thickness(0)
            }

            fd.Blocks.Add(P)
        Next

    End Sub
End Class
