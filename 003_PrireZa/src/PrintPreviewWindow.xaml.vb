' Preview window that turns bitmap data into a paginated view. The full constructor records the
' page size and loads a FlowDocument template, which an optional ImgDocumentRenderer fills, then
' queues LoadXps at idle priority. LoadXps writes the document into an in-memory XPS package and
' hands its fixed document sequence to docViewer. The page size lives in a Shared field, so it is
' common to all instances and must be set before a template is loaded.
Imports System
Imports System.Collections.Generic
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Media
Imports System.IO
Imports System.IO.Packaging
Imports System.Windows.Xps.Packaging

Partial Public Class PrintPreviewWindow
    Inherits Window
    ''' <summary>
    ''' 数据
    ''' </summary>
    Private ReadOnly m_data As Object
    ''' <summary>
    ''' Document for the XpsDocumentViewer
    ''' </summary>
    Private ReadOnly m_doc As FlowDocument

    Public Property Psize() As System.Printing.PageMediaSize
        Get
            Return m_Psize
        End Get
        Set(ByVal value As System.Printing.PageMediaSize)
            m_Psize = value
        End Set
    End Property
    ''' <summary>
    ''' Shared backing field: setting Psize, or constructing any instance with a size, changes it
    ''' for every instance.
    ''' </summary>
    Private Shared m_Psize As System.Printing.PageMediaSize

    ''' <summary>
    ''' 加載并渲染数据
    ''' </summary>
    ''' <param name="strTmplName">Load the template of this name.</param>
    ''' <param name="data">The data to render.</param>
    Public Function LoadDocumentAndRender(ByVal strTmplName As String, ByVal data As List(Of System.Drawing.Bitmap), Optional ByVal renderer As ImgDocumentRenderer = Nothing) As FlowDocument
        ' Template loading is outside the Try, so a bad name or a resource that is not a
        ' FlowDocument throws to the caller.
        Dim doc = DirectCast(Application.LoadComponent(New Uri(strTmplName, UriKind.RelativeOrAbsolute)), FlowDocument)
        Try
            doc.PagePadding = New Thickness(0)
            ' PageMediaSize measures in 1/96 inch, matching WPF units; an empty Width or Height,
            ' or no size set, throws here and is shown in a message box, and the partly set-up
            ' document is still returned.
            doc.PageWidth = m_Psize.Width.Value
            doc.PageHeight = m_Psize.Height.Value
            doc.DataContext = data
            If renderer IsNot Nothing Then
                renderer.Render(doc, data)
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        Return doc
    End Function
    ''' <summary>
    ''' Loads no document and queues no XPS load, so m_doc stays Nothing.
    ''' </summary>
    Public Sub New(ByVal strTmplName As String)
        InitializeComponent()
    End Sub
    Public Sub New(ByVal strTmplName As String, ByVal ps As System.Printing.PageMediaSize, ByVal data As Object, Optional ByVal renderer As ImgDocumentRenderer = Nothing)
        InitializeComponent()
        m_Psize = ps
        m_data = data
        ' m_Psize is assigned first because LoadDocumentAndRender reads it.
        m_doc = LoadDocumentAndRender(strTmplName, data, renderer)
        ' ApplicationIdle lets the window finish loading and rendering before the slower XPS
        ' conversion runs.
        Dispatcher.BeginInvoke(New LoadXpsMethod(AddressOf LoadXps), System.Windows.Threading.DispatcherPriority.ApplicationIdle)
    End Sub
    Public Sub LoadXps()
        Dim pkg As Package = Package.Open(New MemoryStream(), FileMode.Create, FileAccess.ReadWrite)
        Dim pkgUri As New Uri("pack://InMemoryDocument.xps")
        ' AddPackage refuses a URI that is already registered, so any package left under this
        ' fixed URI by an earlier preview is removed first.
        PackageStore.RemovePackage(pkgUri)
        PackageStore.AddPackage(pkgUri, pkg)
        Dim xpsDoc As New XpsDocument(pkg, CompressionOption.Fast, pkgUri.AbsoluteUri)
        Dim writer As System.Windows.Xps.XpsDocumentWriter = XpsDocument.CreateXpsDocumentWriter(xpsDoc)
        ' The writer paginates the flow document into fixed pages at the page size set when it was
        ' loaded.
        writer.Write(CType(m_doc, IDocumentPaginatorSource).DocumentPaginator)
        docViewer.Document = xpsDoc.GetFixedDocumentSequence()
        xpsDoc.Close()
    End Sub


    ''' <summary>
    ''' Method to call LoadXps
    ''' </summary>
    Private Delegate Sub LoadXpsMethod()
End Class
