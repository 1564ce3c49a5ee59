''' <summary>
''' Subclass of 关联 whose constructor only calls the base constructor.
''' </summary>
Public Class 新关联
    Inherits 关联
    Sub New()
        MyBase.New()
    End Sub
End Class
