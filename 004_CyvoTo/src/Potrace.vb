' Exposes the CsPotrace tracer under the CyvoTo namespace without changes.
Namespace CyvoTo
Public Class Potrace
    Inherits CsPotrace.Potrace
End Class
End Namespace
