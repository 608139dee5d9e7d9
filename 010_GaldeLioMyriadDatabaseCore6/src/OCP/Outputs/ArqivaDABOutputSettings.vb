Imports System.Runtime.Serialization
Imports GaldeLio.MyriadDatabaseCore6.My.Resources

Namespace OCP.Outputs
''' <summary>
''' Settings for Arqiva data services gateways. The credentials are the inherited Username and
''' Password (issuer and secret) together with KeyId.
''' </summary>
Public Class ArqivaDABOutputSettings
    Inherits OcpOutputSettingsBase

    Public Sub New()
        OutputType = OutputTypeEnum.ArqivaDab
    End Sub

    Protected Overrides Function GetDefaultOutputTypeReference() As String
        Return "ArqivaDAB"
    End Function

#Region "Properties"
    ''' <summary>
    ''' One gateway entry, with Port defaulting to 4443. It raises no change events, so edits to an
    ''' entry's fields are not reported to bound screens.
    ''' </summary>
    Public Class DsgInfo
        Public Property Address As String
        Public Property Port As Integer = 4443
        Public Property DataSourceId As String
    End Class

    Private _IsDeserializing As Boolean = False

    ''' <summary>
    ''' While loading, the Gateways getter must not create a list of its own, so the field is
    ''' cleared and the flag is set before any member is read.
    ''' </summary>
    <OnDeserializing()> _
    Private Sub OnDeserializing(ByVal context As StreamingContext)
        _Hosts = Nothing
        _IsDeserializing = True
    End Sub
    <OnDeserialized()> _
    Private Sub OnDeserialized(ByVal context As StreamingContext)
        _IsDeserializing = False
    End Sub

    Private _Hosts As New List(Of DsgInfo)
    ''' <summary>
    ''' The IP/Hostname and port details for primary and backup Arqiva Data Services Output Gateways
    ''' </summary>
    Public Property Gateways As List(Of DsgInfo)
        Get
            ' Outside loading, a Nothing list is replaced with an empty one on read, so callers
            ' never get Nothing here.
            If Not _IsDeserializing AndAlso _Hosts Is Nothing Then _Hosts = New List(Of DsgInfo)
            Return _Hosts
        End Get
        Set(value As List(Of DsgInfo))
            ' List Equals compares references, so assigning the same instance raises nothing,
            ' while a different list with identical items does raise a change.
            If _Hosts Is Nothing OrElse Not _Hosts.Equals(value) Then
                _Hosts = value
                NotifyPropertyChanged(NameOf(Gateways))
            End If
        End Set
    End Property


    Private _KeyId As String
    ''' <summary>
    ''' As provided by Arqiva in the Key ID/Entity ID email
    ''' </summary>
    Public Property KeyId() As String
        Get
            Return _KeyId
        End Get
        Set(ByVal value As String)
            If _KeyId Is Nothing OrElse Not _KeyId.Equals(value) Then
                _KeyId = value
                NotifyPropertyChanged("KeyId")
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
    ''' Every gateway needs an address and a data source ID. The credentials are checked only after
    ''' all gateways pass.
    ''' </summary>
    Public Overrides Sub ValidateSettings()
        'at least 1 gateway
        If Gateways.Count = 0 Then Throw New ArgumentException(OCPResources.YouMustAddAtLeast1HostText)
        'all gateways must have addresses
        For Each g In Gateways
            If String.IsNullOrWhiteSpace(g.Address) OrElse String.IsNullOrWhiteSpace(g.DataSourceId) Then Throw New ArgumentException(OCPResources.YouMustEnterIpAddressDataSourceIdForEachArqivaDataServicesGatewayText)
            If Not IsInRange(g.Port, 1, 65535) Then Throw New ArgumentOutOfRangeException(String.Format(OCPResources.YouMustEnterValidPortForEachGatewayFrom1To0Text, 65535))
        Next
        'need username
        If String.IsNullOrWhiteSpace(Username) Then Throw New ArgumentException(OCPResources.YouMustEnterIssuerAsSuppliedByArqivaText)
        'need password
        If String.IsNullOrWhiteSpace(Password) Then Throw New ArgumentException(OCPResources.YouMustEnterSecretAsSuppliedByArqivaText)
        'need KeyId
        If String.IsNullOrWhiteSpace(KeyId) Then Throw New ArgumentException(OCPResources.YouMustEnterKeyIdAsSuppliedByArqivaText)
    End Sub
End Class
End Namespace
