''' <summary>
''' Root WPF application class, adding nothing to the base Application.
''' </summary>
Class Application
    Inherits Windows.Application

End Class
