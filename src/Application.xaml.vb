Public Class Application
    ' Note that this is the AssemblyInfo object for the *executing* assembly, *not* necessarily
    ' the *entry* assembly.  This is typically OK for GUI applications, but you should use
    ' My.Application.Info from the startup/main form for console applications.

    Friend ReadOnly Property Info() As Microsoft.VisualBasic.ApplicationServices.AssemblyInfo
        <System.Diagnostics.DebuggerHidden()>
        Get
            ' A new AssemblyInfo is built on every read, so callers that use it often should keep
            ' the result.
            Return New Microsoft.VisualBasic.ApplicationServices.AssemblyInfo(System.Reflection.Assembly.GetExecutingAssembly())
        End Get
    End Property

End Class
