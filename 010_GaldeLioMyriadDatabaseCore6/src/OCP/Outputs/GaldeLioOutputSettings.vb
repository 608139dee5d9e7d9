' Settings for an output that sends now-playing data to a web API over HTTP or HTTPS, reusing the
' protocol and request-method enums from HttpOutputSettings. Host, Protocol, Port, Url and APIKey
' together build the computed UriBuilder and FullOutputUrl, so each of their setters also raises
' PropertyChanged for FullOutputUrl, which keeps a displayed preview current. Method,
' UseQueryStringInPostMode, the send delay and UploadImages do not affect the URL and notify only
' themselves. ValidateSettings checks the host, port and key format before use.
Imports System.Runtime.Serialization
Imports GaldeLio.Common6

Namespace OCP.Outputs
Public Class GaldeLioOutputSettings
    Inherits OcpOutputSettingsBase

    Public Sub New()
        OutputType = OutputTypeEnum.GaldeLio
    End Sub

    Protected Overrides Function GetDefaultOutputTypeReference() As String
        Return "broadcast.radio"
    End Function

#Region "Properties"

    Private _BRStationName As String
    Public Property BRStationName() As String
        Get
            Return _BRStationName
        End Get
        Set(ByVal value As String)
            If _BRStationName Is Nothing OrElse Not _BRStationName.Equals(value) Then
                _BRStationName = value
                NotifyPropertyChanged("BRStationName")
            End If
        End Set
    End Property

    Private _APIKey As String
    Public Property APIKey() As String
        Get
            Return _APIKey
        End Get
        Set(ByVal value As String)
            If _APIKey Is Nothing OrElse Not _APIKey.Equals(value) Then
                _APIKey = value
                NotifyPropertyChanged("APIKey")
                ' The key is the last segment of the request path, so any change to it changes the
                ' displayed full URL.
                NotifyPropertyChanged(NameOf(FullOutputUrl))
            End If
        End Set
    End Property

    Private _Host As String = "api.nowplaying.example"
    Public Property Host() As String
        Get
            Return _Host
        End Get
        Set(ByVal value As String)
            If _Host Is Nothing OrElse Not _Host.Equals(value) Then
                _Host = value
                NotifyPropertyChanged("Host")
                NotifyPropertyChanged(NameOf(FullOutputUrl))
            End If
        End Set
    End Property

    ''' <summary>
    ''' 443 matches the default Https protocol, so the built URL carries no explicit port until
    ''' either value changes.
    ''' </summary>
    Private _Port As Integer = 443
    Public Property Port() As Integer
        Get
            Return _Port
        End Get
        Set(ByVal value As Integer)
            If Not _Port.Equals(value) Then
                _Port = value
                NotifyPropertyChanged("Port")
                NotifyPropertyChanged(NameOf(FullOutputUrl))
            End If
        End Set
    End Property

    Private _Protocol As HttpOutputSettings.HttpProtocolEnum = HttpOutputSettings.HttpProtocolEnum.Https
    Public Property Protocol() As HttpOutputSettings.HttpProtocolEnum
        Get
            Return _Protocol
        End Get
        Set(ByVal value As HttpOutputSettings.HttpProtocolEnum)
            If Not _Protocol.Equals(value) Then
                _Protocol = value
                NotifyPropertyChanged("Protocol")
                NotifyPropertyChanged(NameOf(FullOutputUrl))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Defaults to Post. Changing it does not notify FullOutputUrl, because the method is not part
    ''' of the built address.
    ''' </summary>
    Private _Method As HttpOutputSettings.HttpRequestTypeEnum = HttpOutputSettings.HttpRequestTypeEnum.Post
    Public Property Method() As HttpOutputSettings.HttpRequestTypeEnum
        Get
            Return _Method
        End Get
        Set(ByVal value As HttpOutputSettings.HttpRequestTypeEnum)
            If Not _Method.Equals(value) Then
                _Method = value
                NotifyPropertyChanged("Method")
            End If
        End Set
    End Property

    Private _Url As String = "/api/song/new/"
    Public Property Url() As String
        Get
            Return _Url
        End Get
        Set(ByVal value As String)
            If _Url Is Nothing OrElse Not _Url.Equals(value) Then
                _Url = value
                NotifyPropertyChanged("Url")
                NotifyPropertyChanged(NameOf(FullOutputUrl))
            End If
        End Set
    End Property

    Private _UseQueryStringInPostMode As Boolean
    Public Property UseQueryStringInPostMode() As Boolean
        Get
            Return _UseQueryStringInPostMode
        End Get
        Set(ByVal value As Boolean)
            If Not _UseQueryStringInPostMode.Equals(value) Then
                _UseQueryStringInPostMode = value
                NotifyPropertyChanged("UseQueryStringInPostMode")
            End If
        End Set
    End Property

    Private _UseSendDelay As Boolean = True
    Public Property UseSendDelay() As Boolean
        Get
            Return _UseSendDelay
        End Get
        Set(ByVal value As Boolean)
            If Not _UseSendDelay.Equals(value) Then
                _UseSendDelay = value
                NotifyPropertyChanged("UseSendDelay")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Defaults to 20 seconds, with UseSendDelay defaulting to true. Neither value is validated
    ''' here.
    ''' </summary>
    Private _SendDelay As TimeSpan = TimeSpan.FromSeconds(20)
    Public Property SendDelay() As TimeSpan
        Get
            Return _SendDelay
        End Get
        Set(ByVal value As TimeSpan)
            If Not _SendDelay.Equals(value) Then
                _SendDelay = value
                NotifyPropertyChanged("SendDelay")
            End If
        End Set
    End Property

    Private _UploadImages As Boolean
    Public Property UploadImages() As Boolean
        Get
            Return _UploadImages
        End Get
        Set(ByVal value As Boolean)
            If Not _UploadImages.Equals(value) Then
                _UploadImages = value
                NotifyPropertyChanged("UploadImages")
            End If
        End Set
    End Property
#End Region

#Region "Computed Properties"
    ''' <summary>
    ''' Computed on every read and marked to be skipped by both System.Text.Json and data-contract
    ''' serialization, so only the underlying fields are stored.
    ''' </summary>
    <Text.Json.Serialization.JsonIgnore>
    <IgnoreDataMember>
    Public ReadOnly Property UriBuilder As UriBuilder
        Get
            ' A fresh builder is created on each read, so changes made to the returned object are
            ' not kept.
            Dim b As New UriBuilder
            Try
                b.Host = Host
                ' A port is set only when it is positive and differs from the scheme's default.
                ' For example, Https with 8443 gives an explicit :8443, while Https with 443 or
                ' Http with 80 leaves the builder's default. For any other protocol value, neither
                ' scheme nor port is set here.
                If Protocol = HttpOutputSettings.HttpProtocolEnum.Http Then
                    b.Scheme = "http://"
                    If Port > 0 AndAlso Port <> 80 Then
                        b.Port = Port
                    End If
                ElseIf Protocol = HttpOutputSettings.HttpProtocolEnum.Https Then
                    b.Scheme = "https://"
                    If Port > 0 AndAlso Port <> 443 Then
                        b.Port = Port
                    End If
                End If
                ' Ensures exactly one slash between the path and the key: Url "/api/song/new"
                ' becomes "/api/song/new/" and then has APIKey appended. A Url that is Nothing
                ' makes EndsWith throw, which lands in the Catch below.
                Dim f As String = Url
                If Not f.EndsWith("/") Then f &= "/"
                f &= APIKey
                b.Path = f
            Catch ex As Exception
                ' Any failure while building, such as a host the builder rejects, yields an empty
                ' builder instead of an exception, so readers of this property never see an error
                ' from it.
                b = New UriBuilder
            End Try
            Return b
        End Get
    End Property

    <Text.Json.Serialization.JsonIgnore>
    <IgnoreDataMember>
    Public ReadOnly Property FullOutputUrl() As String
        Get
            Dim r As String
            Try
                ' The URI is URL-decoded so the displayed text shows readable characters instead
                ' of percent escapes. Any failure while building the Uri gives the fixed text
                ' "<Invalid URL>", so a preview binding never throws.
                r = Net.WebUtility.UrlDecode(UriBuilder.Uri.ToString)
            Catch ex As Exception
                r = "<Invalid URL>"
            End Try
            Return r
        End Get
    End Property
#End Region

    Public Overrides Sub ValidateSettings()
        If String.IsNullOrWhiteSpace(Host) Then
            Throw New FormatException(My.Resources.OCPResources.HostCannotBeEmptyText)
        ElseIf Host.ToLower Like "*://*" Then
            Throw New FormatException(My.Resources.OCPResources.HostCannotContainProtocolPrefixText)
        End If
        ' Allowed range is 1 to 65535. Zero or negative values fail, as does anything above 65535.
        If Port <= 0 OrElse Port > 65535 Then Throw New FormatException(String.Format(My.Resources.OCPResources.PortIsOutsideValidRangeOf0To1Text, 0, 65535))
        ' The key must parse as a GUID in any format Guid.TryParse accepts, and the parsed value
        ' itself is discarded. A Nothing or blank key fails this check.
        Dim g As Guid
        If Not Guid.TryParse(APIKey, g) Then
            Throw New FormatException(My.Resources.InternetResources.InvalidApiKeyText)
        End If
    End Sub
End Class
End Namespace
