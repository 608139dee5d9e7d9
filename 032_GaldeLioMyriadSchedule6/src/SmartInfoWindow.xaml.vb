Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.SmartInfo

''' <summary>
''' Shows what one smart info engine currently displays for its station.
''' </summary>
Partial Public Class SmartInfoWindow
    Inherits Window

    Public Sub New(engineIndex As Integer, engine As SmartInfoEngine, appCallback As IAppCallback)
        InitializeComponent()
        Title &= $" {engineIndex}"
        SmartInfoControl.SmartInfoEngine = engine
    End Sub

End Class

''' <summary>
''' Holds the smart info engine whose item its content shows.
''' </summary>
Public Class SmartInfoView
    Inherits ContentControl

    Private _SmartInfoEngine As SmartInfoEngine
    Public Property SmartInfoEngine As SmartInfoEngine
        Get
            Return _SmartInfoEngine
        End Get
        Set(value As SmartInfoEngine)
            _SmartInfoEngine = value
            DataContext = value
        End Set
    End Property

End Class
