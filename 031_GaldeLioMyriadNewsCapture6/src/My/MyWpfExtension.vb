#If _MyType <> "Empty" Then

Namespace My
    ''' <summary>
    ''' My.Application for this WPF program: the running Application, with its capture engine,
    ''' databases and settings.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()>
    Module MyWpfExtension

        Friend ReadOnly Property Application() As Application
            Get
                Return CType(Global.System.Windows.Application.Current, Application)
            End Get
        End Property

        Private ReadOnly s_Computer As New ThreadSafeObjectProvider(Of Global.Microsoft.VisualBasic.Devices.Computer)
        Friend ReadOnly Property Computer() As Global.Microsoft.VisualBasic.Devices.Computer
            Get
                Return s_Computer.GetInstance()
            End Get
        End Property

    End Module
End Namespace

#End If
