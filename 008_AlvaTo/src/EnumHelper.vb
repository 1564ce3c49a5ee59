''' <summary>
''' Declares four numbered states, each tagged with a Description attribute for display text, and a
''' renderer contract whose two Render overloads fill a FlowDocument from bitmaps or from Pimg
''' items.
''' </summary>
Public Enum EnableType
    <ComponentModel.Description("禁用")>
    Enable = 0
    <ComponentModel.Description("上锁")>
    Lock = 1
    <ComponentModel.Description("解锁")>
    UnLock = 2
    <ComponentModel.Description("设置")>
    Setting = 3
End Enum
Public Interface ImgDocumentRenderer
    Sub Render(ByVal doc As System.Windows.Documents.FlowDocument, ByVal data As List(Of System.Drawing.Bitmap))
    Sub Render(ByVal doc As System.Windows.Documents.FlowDocument, ByVal data As List(Of CyvoTo.Pimg))
End Interface
