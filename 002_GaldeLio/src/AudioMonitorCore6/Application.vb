' Declares the WPF application class, with an Info property built on each read from the assembly
' containing this code.
Imports System.Windows

Namespace AudioMonitorCore6
Friend Class Application
    Inherits System.Windows.Application

    <DebuggerHidden>
    Friend ReadOnly Property Info As Microsoft.VisualBasic.ApplicationServices.AssemblyInfo
        Get
            Return New Microsoft.VisualBasic.ApplicationServices.AssemblyInfo(Reflection.Assembly.GetExecutingAssembly())
        End Get
    End Property
End Class
End Namespace
