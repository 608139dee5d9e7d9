Option Strict On
Option Explicit On


Friend Class Application
    Inherits Global.System.Windows.Application

    <Global.System.Diagnostics.DebuggerHidden()> _
    Friend ReadOnly Property Info() As Global.Microsoft.VisualBasic.ApplicationServices.AssemblyInfo
        Get
            Dim Application As Global.Microsoft.VisualBasic.ApplicationServices.AssemblyInfo = New Global.Microsoft.VisualBasic.ApplicationServices.AssemblyInfo(Global.System.Reflection.Assembly.GetExecutingAssembly())
            Return Application
        End Get
    End Property
End Class
