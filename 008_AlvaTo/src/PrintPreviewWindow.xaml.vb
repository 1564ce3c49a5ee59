' Shows a print preview of a FlowDocument template. The template is loaded by URI, its pages are
' sized to the shared media size, its data context is bound, and a renderer can optionally fill
' it. The result is then converted into an in-memory XPS document and shown in docViewer. The
' constructor builds the document right away. It queues the XPS conversion on the dispatcher, so
' m_doc and _Psize must be set before LoadXps runs. The two LoadDocumentAndRender overloads differ
' only in their data list type and renderer type.
Imports CyvoTo, System
Imports System.Drawing
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Threading
Imports System.Windows.Xps.Packaging
Imports System.IO
Imports System.IO.Packaging
Imports System.Printing


Public Class PrintPreviewWindow
    Inherits Window
    Private ReadOnly m_data As Object
    Private ReadOnly m_doc As FlowDocument
    ''' <summary>
    ''' Shared, so the size set by the most recent constructor call is what every instance's
    ''' property and load methods use.
    ''' </summary>
    Private Shared _Psize As PageMediaSize
    Public Property Psize As PageMediaSize
        Get
            Return _Psize
        End Get
        Set(ByVal value As PageMediaSize)
            _Psize = value
        End Set
    End Property
    Public Function LoadDocumentAndRender(ByVal strTmplName As String, ByVal data As List(Of Bitmap), Optional ByVal renderer As ImgDocumentRenderer = Nothing) As FlowDocument
        ' Loading sits outside the Try, so a bad template URI or a root that is not a FlowDocument
        ' propagates to the caller.
        Dim doc As FlowDocument = DirectCast(Application.LoadComponent(New Uri(strTmplName, UriKind.RelativeOrAbsolute)), FlowDocument)
        Try
            doc.PagePadding = New Thickness(0)
            ' If _Psize or its Width or Height is unset, this throws; the Catch then returns the
            ' document without page sizing.
            doc.PageWidth = _Psize.Width.Value
            doc.PageHeight = _Psize.Height.Value
            doc.DataContext = data

            If renderer IsNot Nothing Then
                renderer.Render(doc, data)
            End If
        Catch ex As Exception
            ' Failures are only traced, and the caller still receives the possibly half-configured
            ' document.
            Trace.WriteLine(ex.Message.ToString())
        End Try
        Return doc
    End Function
    Public Function LoadDocumentAndRender(ByVal strTmplName As String, ByVal data As List(Of CyvoTo.Pimg), Optional ByVal renderer As ImageRender = Nothing) As FlowDocument
        Dim doc As FlowDocument = DirectCast(Application.LoadComponent(New Uri(strTmplName, UriKind.RelativeOrAbsolute)), FlowDocument)
        Try
            doc.PagePadding = New Thickness(0)
            doc.PageWidth = _Psize.Width.Value
            doc.PageHeight = _Psize.Height.Value
            doc.DataContext = data
            If renderer IsNot Nothing Then
                renderer.Render(doc, data)
            End If
        Catch ex As Exception
            Trace.WriteLine(ex.ToString())
        End Try
        Return doc
    End Function
    Public Sub New(ByVal strTmplName As String)
        InitializeComponent()
    End Sub
    Public Sub New(ByVal strTmplName As String, ByVal ps As PageMediaSize, ByVal data As Object, Optional ByVal renderer As ImgDocumentRenderer = Nothing)
        InitializeComponent()
        _Psize = ps
        m_data = data
        ' data must be a List(Of Bitmap) or Nothing, otherwise CType throws InvalidCastException.
        m_doc = LoadDocumentAndRender(strTmplName, CType(data, List(Of Bitmap)), renderer)
        ' Deferred to ApplicationIdle so conversion runs after construction and pending
        ' higher-priority dispatcher work.
        Me.Dispatcher.BeginInvoke(New LoadXpsMethod(AddressOf LoadXps), DispatcherPriority.ApplicationIdle)
    End Sub
    Private Delegate Sub LoadXpsMethod()
    Public Sub LoadXps()
        Dim pkg As Package = Package.Open(New MemoryStream(), FileMode.Create, FileAccess.ReadWrite)
        Dim packageUri As New Uri("pack://InMemoryDocument.xps")
        ' The URI is fixed, so any earlier registration is removed first; AddPackage rejects a URI
        ' that is already registered.
        PackageStore.RemovePackage(packageUri)
        PackageStore.AddPackage(packageUri, pkg)
        Dim xpsDocument As New XpsDocument(pkg, CompressionOption.Fast, packageUri.AbsoluteUri)
        Dim xpsWriter = XpsDocument.CreateXpsDocumentWriter(xpsDocument)
        ' Writing paginates the flow document into fixed pages using the PageWidth and PageHeight
        ' set during loading.
        xpsWriter.Write(CType(m_doc, IDocumentPaginatorSource).DocumentPaginator)
        docViewer.Document = xpsDocument.GetFixedDocumentSequence()
        xpsDocument.Close()
    End Sub
End Class
