' Holds the connection and text settings for a DAB server output: server host, port and
' case-sensitive service name, an optional character cap, and alternate strings with a flag that
' controls when they are sent. Each setter stores its value and raises PropertyChanged only when
' the value differs, so bound views refresh only on real changes. ValidateSettings is the single
' gate that checks the values before use and reports the first problem by throwing.
Imports GaldeLio.MyriadDatabaseCore6.My.Resources

Namespace OCP.Outputs
Public Class DABOutputSettings
    Inherits OcpOutputSettingsBase

    Public Sub New()
        OutputType = OutputTypeEnum.Dab
    End Sub

    Protected Overrides Function GetDefaultOutputTypeReference() As String
        Return "DAB"
    End Function

#Region "Properties"
    Private _Host As String
    ''' <summary>
    ''' IP address or Hostname of DAB server
    ''' </summary>
    Public Property Host() As String
        Get
            Return _Host
        End Get
        Set(ByVal value As String)
            ' When the current value is Nothing, the assignment and notification always happen,
            ' even if the new value is also Nothing. Otherwise String.Equals is an ordinal,
            ' case-sensitive comparison, so "Server" to "server" counts as a change.
            If _Host Is Nothing OrElse Not _Host.Equals(value) Then
                _Host = value
                NotifyPropertyChanged("Host")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Starts at 4000, but the setter accepts any integer; the 1 to 65535 range is enforced only
    ''' later by ValidateSettings.
    ''' </summary>
    Private _Port As Integer = 4000
    Public Property Port() As Integer
        Get
            Return _Port
        End Get
        Set(ByVal value As Integer)
            If Not _Port.Equals(value) Then
                _Port = value
                NotifyPropertyChanged("Port")
            End If
        End Set
    End Property

    Private _ServiceName As String
    ''' <summary>
    ''' As recorded on the DAB Server.  Case sensitive.
    ''' </summary>
    Public Property ServiceName() As String
        Get
            Return _ServiceName
        End Get
        Set(ByVal value As String)
            If _ServiceName Is Nothing OrElse Not _ServiceName.Equals(value) Then
                _ServiceName = value
                NotifyPropertyChanged("ServiceName")
            End If
        End Set
    End Property

    Private _UseMaxChars As Boolean
    Public Property UseMaxChars() As Boolean
        Get
            Return _UseMaxChars
        End Get
        Set(ByVal value As Boolean)
            If Not _UseMaxChars.Equals(value) Then
                _UseMaxChars = value
                NotifyPropertyChanged("UseMaxChars")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Starts at 128. Neither this setter nor ValidateSettings checks it, so zero or negative
    ''' values are stored as given.
    ''' </summary>
    Private _MaxChars As Integer = 128
    Public Property MaxChars() As Integer
        Get
            Return _MaxChars
        End Get
        Set(ByVal value As Integer)
            If Not _MaxChars.Equals(value) Then
                _MaxChars = value
                NotifyPropertyChanged("MaxChars")
            End If
        End Set
    End Property

    Private _AlternateStrings As New List(Of String)
    ''' <summary>
    ''' Alternate DLS strings to be displayed.  These are url-encoded when sent.
    ''' </summary>
    Public Property AlternateStrings() As List(Of String)
        Get
            Return _AlternateStrings
        End Get
        Set(ByVal value As List(Of String))
            ' List.Equals compares references, not contents: assigning the same list instance
            ' raises nothing, while a new list with identical items replaces the old one and
            ' notifies.
            If _AlternateStrings Is Nothing OrElse Not _AlternateStrings.Equals(value) Then
                _AlternateStrings = value
                NotifyPropertyChanged("AlternateStrings")
            End If
        End Set
    End Property

    Private _OnlySendAlternateStringWhenEmpty As Boolean = True
    ''' <summary>
    ''' When Enabled, the AlternateString(s) will only be sent from the DAB server when no other titles such as MediaStream are being announced. When disabled, the AlternateString(s) will always be sent.
    ''' </summary>
    Public Property OnlySendAlternateStringWhenEmpty() As Boolean
        Get
            Return _OnlySendAlternateStringWhenEmpty
        End Get
        Set(ByVal value As Boolean)
            If Not _OnlySendAlternateStringWhenEmpty.Equals(value) Then
                _OnlySendAlternateStringWhenEmpty = value
                NotifyPropertyChanged("OnlySendAlternateStringWhenEmpty")
            End If
        End Set
    End Property
#End Region
    ''' <summary>
    ''' Checks run in a fixed order (host, port, service name) and stop at the first failure, so an
    ''' empty host is reported even if the port is also invalid. For example, a port of 0 or 70000
    ''' raises ArgumentOutOfRangeException with 65535 put into the message.
    ''' </summary>
    Public Overrides Sub ValidateSettings()
        'host
        If String.IsNullOrWhiteSpace(Host) Then Throw New ArgumentException(OCPResources.HostCannotBeEmptyText)
        'port
        If Port <= 0 OrElse Port > 65535 Then Throw New ArgumentOutOfRangeException(String.Format(OCPResources.PortIsOutsideValidRange1To0Text, 65535))
        'ServiceName
        If String.IsNullOrWhiteSpace(ServiceName) Then Throw New ArgumentException(OCPResources.ServiceNameCannotBeEmptyText)
    End Sub
End Class
End Namespace
