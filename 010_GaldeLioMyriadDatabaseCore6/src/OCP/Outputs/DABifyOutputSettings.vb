' Holds the websocket address and station identifier for a DABify output. Both are plain strings
' with change notification, and ValidateSettings only requires that neither is blank.
Imports Newtonsoft.Json
Imports GaldeLio.MyriadDatabaseCore6.My.Resources

Namespace OCP.Outputs
Public Class DABifyOutputSettings
    Inherits OcpOutputSettingsBase

    Public Sub New()
        OutputType = OutputTypeEnum.DABify
    End Sub

    Protected Overrides Function GetDefaultOutputTypeReference() As String
        Return "DABify"
    End Function

#Region "Properties"
    ''' <summary>
    ''' Starts with a preset websocket address, so a new instance passes the address check before
    ''' anything is edited.
    ''' </summary>
    Private _NetworkAddress As String = "wss://br.platform.dabify.io"
    ''' <summary>
    ''' The websocket URI on the DABify server, e.g. wss://br.platform.dabify.net
    ''' </summary>
    Public Property NetworkAddress() As String
        Get
            Return _NetworkAddress
        End Get
        Set(ByVal value As String)
            If _NetworkAddress Is Nothing OrElse Not _NetworkAddress.Equals(value) Then
                _NetworkAddress = value
                NotifyPropertyChanged("NetworkAddress")
            End If
        End Set
    End Property

    Private _StationId As String
    ''' <summary>
    ''' The station ID
    ''' </summary>
    Public Property StationId() As String
        Get
            Return _StationId
        End Get
        Set(ByVal value As String)
            If _StationId Is Nothing OrElse Not _StationId.Equals(value) Then
                _StationId = value
                NotifyPropertyChanged("StationId")
            End If
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Station ID is checked first, so if both values are blank only the station ID message is
    ''' raised. The address is checked for blank text only and is never parsed as a URI.
    ''' </summary>
    Public Overrides Sub ValidateSettings()
        'Verify Station ID
        If String.IsNullOrWhiteSpace(StationId) Then Throw New ArgumentException(OCPResources.StationIdCannotBeEmptyText)
        If String.IsNullOrWhiteSpace(NetworkAddress) Then Throw New ArgumentException(OCPResources.NetworkAddressCannotBeEmptyText)
    End Sub
End Class
End Namespace
