''' <summary>
''' WPF application class; Info returns assembly metadata read from the currently executing
''' assembly.
''' </summary>
Friend Class Application
    Inherits System.Windows.Application

    <DebuggerHidden()>
    Friend ReadOnly Property Info As Microsoft.VisualBasic.ApplicationServices.AssemblyInfo
        Get
            Return New Microsoft.VisualBasic.ApplicationServices.AssemblyInfo(System.Reflection.Assembly.GetExecutingAssembly())
        End Get
    End Property
End Class
