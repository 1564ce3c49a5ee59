Imports System.Windows

Class Application

    ''' <summary>
    ''' Each read builds a new AssemblyInfo for the assembly that contains this code, rather than
    ''' returning a cached one.
    ''' </summary>
    Friend ReadOnly Property Info As Microsoft.VisualBasic.ApplicationServices.AssemblyInfo
        <Global.System.Diagnostics.DebuggerHidden()>
        Get
            Return New Microsoft.VisualBasic.ApplicationServices.AssemblyInfo(Global.System.Reflection.Assembly.GetExecutingAssembly())
        End Get
    End Property

End Class
