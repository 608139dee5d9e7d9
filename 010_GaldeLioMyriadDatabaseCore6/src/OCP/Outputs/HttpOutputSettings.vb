' Holds the settings for sending output over HTTP and builds a URI for display from the host,
' protocol, port and path. Each setter stores a value only when it differs from the current one,
' then raises PropertyChanged through the base class. The four URI inputs also announce
' FullOutputUrl, because that property is recomputed from them on every read. ValidateSettings
' rejects an unusable host, port or credential combination by throwing a FormatException with a
' resource message.
Imports System.ComponentModel
Imports Newtonsoft.Json

Namespace OCP.Outputs
    Public Class HttpOutputSettings
        Inherits OcpOutputSettingsBase

        ''' <summary>
        ''' This is the only place the type is fixed, because the base class's OutputType setter is
        ''' Protected.
        ''' </summary>
        Public Sub New()
            OutputType = OutputTypeEnum.Http
        End Sub

        ''' <summary>
        ''' The base class's field initializer calls this before this class's own fields and
        ''' constructor body run, so it returns a constant and reads no instance state. The base
        ''' falls back to this value whenever OutputTypeReference is blank.
        ''' </summary>
        Protected Overrides Function GetDefaultOutputTypeReference() As String
            Return "HTTP"
        End Function

        Private _Host As String
        Public Property Host As String
            Get
                Return _Host
            End Get
            Set(value As String)
                ' A Nothing field always takes the assignment and notifies, even when value is
                ' also Nothing. A non-Nothing field compared with a Nothing value is unequal, so
                ' clearing the property also notifies.
                If _Host Is Nothing OrElse Not _Host.Equals(value) Then
                    _Host = value
                    NotifyPropertyChanged("Host")
                    ' FullOutputUrl is derived from Host, Port, Protocol and Url, so each of those
                    ' setters announces it to keep bound views current.
                    NotifyPropertyChanged("FullOutputUrl")
                End If
            End Set
        End Property
        ''' <summary>
        ''' 80 matches the default Http protocol, so a new instance produces no explicit port in the
        ''' built URI.
        ''' </summary>
        Private _Port As Integer = 80
        Public Property Port As Integer
            Get
                Return _Port
            End Get
            Set(value As Integer)
                If Not _Port.Equals(value) Then
                    _Port = value
                    NotifyPropertyChanged("Port")
                    NotifyPropertyChanged("FullOutputUrl")
                End If
            End Set
        End Property
        Private _Protocol As HttpProtocolEnum
        Public Property Protocol As HttpProtocolEnum
            Get
                Return _Protocol
            End Get
            Set(value As HttpProtocolEnum)
                If Not _Protocol.Equals(value) Then
                    _Protocol = value
                    NotifyPropertyChanged("Protocol")
                    NotifyPropertyChanged("FullOutputUrl")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Method has no part in the URI, so only its own name is announced.
        ''' </summary>
        Private _Method As HttpRequestTypeEnum
        Public Property Method As HttpRequestTypeEnum
            Get
                Return _Method
            End Get
            Set(value As HttpRequestTypeEnum)
                If Not _Method.Equals(value) Then
                    _Method = value
                    NotifyPropertyChanged("Method")
                End If
            End Set
        End Property

        Private _Url As String = ""
        Public Property Url As String
            Get
                Return _Url
            End Get
            Set(value As String)
                If _Url Is Nothing OrElse Not _Url.Equals(value) Then
                    _Url = value
                    NotifyPropertyChanged("Url")
                    NotifyPropertyChanged("FullOutputUrl")
                End If
            End Set
        End Property


        Private _UseQueryStringInPostMode As Boolean
        Public Property UseQueryStringInPostMode As Boolean
            Get
                Return _UseQueryStringInPostMode
            End Get
            Set(value As Boolean)
                If Not _UseQueryStringInPostMode.Equals(value) Then
                    _UseQueryStringInPostMode = value
                    NotifyPropertyChanged("UseQueryStringInPostMode")
                End If
            End Set
        End Property


        Private _BearerToken As String
        Public Property BearerToken As String
            Get
                Return _BearerToken
            End Get
            Set(value As String)
                If _BearerToken Is Nothing OrElse Not _BearerToken.Equals(value) Then
                    _BearerToken = value
                    NotifyPropertyChanged("BearerToken")
                End If
            End Set
        End Property

        ''' <summary>
        ''' List equality is by reference. Assigning another list with the same items still
        ''' notifies, while adding or removing items in place raises nothing.
        ''' </summary>
        Private _AlternateStrings As New List(Of String)
        Public Property AlternateStrings As List(Of String)
            Get
                Return _AlternateStrings
            End Get
            Set(value As List(Of String))
                If _AlternateStrings Is Nothing OrElse Not _AlternateStrings.Equals(value) Then
                    _AlternateStrings = value
                    NotifyPropertyChanged("AlternateStrings")
                End If
            End Set
        End Property

        Private _OnlySendAlternateStringWhenEmpty As Boolean = True
        Public Property OnlySendAlternateStringWhenEmpty As Boolean
            Get
                Return _OnlySendAlternateStringWhenEmpty
            End Get
            Set(value As Boolean)
                If Not _OnlySendAlternateStringWhenEmpty.Equals(value) Then
                    _OnlySendAlternateStringWhenEmpty = value
                    NotifyPropertyChanged("OnlySendAlternateStringWhenEmpty")
                End If
            End Set
        End Property


        Private _UseSendDelay As Boolean
        Public Property UseSendDelay As Boolean
            Get
                Return _UseSendDelay
            End Get
            Set(value As Boolean)
                If Not _UseSendDelay.Equals(value) Then
                    _UseSendDelay = value
                    NotifyPropertyChanged("UseSendDelay")
                End If
            End Set
        End Property
        ''' <summary>
        ''' The 20-second value is kept even while UseSendDelay is False, so turning the flag on
        ''' restores it.
        ''' </summary>
        Private _SendDelay As TimeSpan = TimeSpan.FromSeconds(20)
        Public Property SendDelay As TimeSpan
            Get
                Return _SendDelay
            End Get
            Set(value As TimeSpan)
                If Not _SendDelay.Equals(value) Then
                    _SendDelay = value
                    NotifyPropertyChanged("SendDelay")
                End If
            End Set
        End Property


        ''' <summary>
        ''' Rebuilt on every read and left out of JSON, because it is derived entirely from the
        ''' stored properties.
        ''' </summary>
        <JsonIgnore>
        Public ReadOnly Property UriBuilder As UriBuilder
            Get
                Dim result As New UriBuilder
                Try
                    result.Host = Me.Host

                    Select Case Me.Protocol
                        Case HttpProtocolEnum.Http
                            result.Scheme = "http://"
                            ' The port is copied only when it is positive and differs from the
                            ' scheme's default; otherwise the builder keeps its unset port and the
                            ' URI uses the scheme's own. Example: Https with 443 shows no port,
                            ' while Https with 8443 appears as :8443.
                            If Me.Port > 0 AndAlso Me.Port <> 80 Then result.Port = Me.Port
                        Case HttpProtocolEnum.Https
                            result.Scheme = "https://"
                            If Me.Port > 0 AndAlso Me.Port <> 443 Then result.Port = Me.Port
                    End Select

                    result.Path = Me.Url
                Catch ex As Exception
                    ' Any failure while assigning the parts, such as a host the builder rejects,
                    ' discards the partial result and returns a freshly constructed builder
                    ' instead of throwing.
                    result = New UriBuilder()
                End Try
                Return result
            End Get
        End Property

        <JsonIgnore>
        Public ReadOnly Property FullOutputUrl As String
            Get
                Dim result As String
                Try
                    ' UrlDecode undoes the percent-escaping the Uri applies to the path, so the
                    ' displayed string shows characters as they were entered in Url.
                    result = Net.WebUtility.UrlDecode(Me.UriBuilder.Uri.ToString)
                Catch ex As Exception
                    ' Reading Uri can still throw, so the property catches it and never passes an
                    ' exception on to a binding.
                    result = "<Invalid URL>"
                End Try
                Return result
            End Get
        End Property

        Public Overrides Sub ValidateSettings()
            If String.IsNullOrWhiteSpace(Me.Host) Then Throw New FormatException(My.Resources.OCPResources.HostCannotBeEmptyText)
            ' The host must be a bare name; any text containing :// is refused, because the scheme
            ' comes from Protocol.
            If Host.ToLower Like "*://*" Then Throw New FormatException(My.Resources.OCPResources.HostCannotContainProtocolPrefixText)
            ' Accepts 1 to 65535. Zero and negative values fail here, even though the URI builder
            ' above simply skips them.
            If Me.Port <= 0 OrElse Me.Port > 65535 Then Throw New FormatException(String.Format(My.Resources.OCPResources.PortIsOutsideValidRangeOf0To1Text, 0, 65535))
            If Me.RequireCredentials Then
                ' VB compares a Nothing string as empty, so a missing Username or BearerToken
                ' counts as not entered. Only both being non-empty throws; having neither set
                ' passes.
                If Me.Username > "" AndAlso Me.BearerToken > "" Then Throw New FormatException(My.Resources.OCPResources.YouMustEnterEitherUsernameOrBearerTokenYouCannotEnterBothText)
            End If
        End Sub

        Public Enum HttpProtocolEnum
            <Description("http://")> Http
            <Description("https://")> Https
        End Enum

        Public Enum HttpRequestTypeEnum
            [Get]
            Post
            Put
        End Enum

    End Class

End Namespace
