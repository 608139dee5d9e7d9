' Exposes the running assembly's metadata from the WPF application class, building a fresh
' AssemblyInfo wrapper each time Info is read.
Imports GaldeLio.MyriadMediaEditorCore6.Extensions
Imports GaldeLio.Common6.Extensions
Imports System.ComponentModel

Friend Class Application
    Inherits System.Windows.Application

    <DebuggerHidden()>
    Friend ReadOnly Property Info() As Global.Microsoft.VisualBasic.ApplicationServices.AssemblyInfo
        Get
            Return New Global.Microsoft.VisualBasic.ApplicationServices.AssemblyInfo(Global.System.Reflection.Assembly.GetExecutingAssembly())
        End Get
    End Property

End Class
