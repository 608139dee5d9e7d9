#If _MyType <> "Empty" Then

Namespace My
    ''' <summary>
    ''' The My namespace of this WPF program: My.Application is the running Application (with its
    ''' resources, stations, databases and settings), My.Computer the machine it runs on.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Module MyWpfExtension
        Private ReadOnly s_Computer As New ThreadSafeObjectProvider(Of Global.Microsoft.VisualBasic.Devices.Computer)

        Friend ReadOnly Property Application() As Application
            Get
                Return CType(Global.System.Windows.Application.Current, Application)
            End Get
        End Property

        Friend ReadOnly Property Computer() As Global.Microsoft.VisualBasic.Devices.Computer
            Get
                Return s_Computer.GetInstance()
            End Get
        End Property
    End Module
End Namespace

#End If
