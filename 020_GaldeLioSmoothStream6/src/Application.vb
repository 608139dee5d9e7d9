' Defines the WPF application class and exposes the executing assembly's metadata through a
' property that builds a new AssemblyInfo on each read.
Imports System.Windows

Friend Class Application
    Inherits Windows.Application

    Friend ReadOnly Property Info As Microsoft.VisualBasic.ApplicationServices.AssemblyInfo
        <Global.System.Diagnostics.DebuggerHidden()>
        Get
            Return New Microsoft.VisualBasic.ApplicationServices.AssemblyInfo(Reflection.Assembly.GetExecutingAssembly)
        End Get
    End Property

End Class
