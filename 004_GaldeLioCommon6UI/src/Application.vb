''' <summary>
''' WPF application class exposing the running assembly's metadata through a read-only Info
''' property.
''' </summary>
Friend Class Application
	Inherits System.Windows.Application

	Friend ReadOnly Property Info() As Microsoft.VisualBasic.ApplicationServices.AssemblyInfo
		<System.Diagnostics.DebuggerHidden()>
		Get
			' Each read builds a fresh AssemblyInfo for the assembly containing this code.
			Return New Microsoft.VisualBasic.ApplicationServices.AssemblyInfo(System.Reflection.Assembly.GetExecutingAssembly())
		End Get
	End Property

End Class
