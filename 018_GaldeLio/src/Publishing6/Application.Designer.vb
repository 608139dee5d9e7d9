Option Strict On
Option Explicit On

Namespace Publishing6
    
    Friend Class Application
        Inherits Global.System.Windows.Application
        
        Friend ReadOnly Property Info() As Global.Microsoft.VisualBasic.ApplicationServices.AssemblyInfo
            <Global.System.Diagnostics.DebuggerHiddenAttribute()> _
            Get
                Dim appInfo As Global.Microsoft.VisualBasic.ApplicationServices.AssemblyInfo = New Global.Microsoft.VisualBasic.ApplicationServices.AssemblyInfo(Global.System.Reflection.Assembly.GetExecutingAssembly)
                Return appInfo
            End Get
        End Property
    End Class
End Namespace
