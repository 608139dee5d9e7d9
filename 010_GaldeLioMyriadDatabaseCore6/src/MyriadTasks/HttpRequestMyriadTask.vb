' Runs one HTTP GET or POST request as a database task and records the response status code as the
' task's result. A user-editable HttpRequestTaskParams object holds the target, method, body and
' credentials, and raises change notifications for each property. DoPrepareWorkAsync must run
' first because it is the only place besides the Params setter that fills _params. DoTaskWorkAsync
' then reads _params to build the message, sends it through HttpController.Instance, and sets
' status, TaskResult and the returned BooleanResult on both success and failure.
Imports GaldeLio.MyriadDatabaseCore6.My.Resources
Imports System.ComponentModel
Imports System.Net
Imports System.Net.Http
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates
Imports System.Text
Imports System.Web.Http
Imports GaldeLio.Common6
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadDatabaseCore6.MyriadTasks

Namespace MyriadTasks

    Public Class HttpRequestMyriadTask
        Inherits MyriadTaskBase

#Region "Crypto Constants"
        ''' <summary>
        ''' These three values are passed together, in the same order, to both CryptoAES.Encrypt and
        ''' CryptoAES.Decrypt, so decryption only reverses values encrypted with this same set.
        ''' </summary>
        Friend Const HttpRequestTaskCryptoPassword As String = "<http-task-crypto-password>"
        Friend Const HttpRequestTaskCryptoSalt As String = "<http-task-crypto-salt>"
        Friend Const HttpRequestTaskCryptoInitVector As String = "<http-task-crypto-iv>"
#End Region

        ''' <summary>
        ''' The setter always assigns when nothing is stored yet. Otherwise it assigns only when
        ''' Equals reports a change, and DirectCast throws if the value is another params type.
        ''' </summary>
        Public Overrides Property Params As MyriadTaskParamsBase
            Get
                Return _params
            End Get
            Set
                If _params Is Nothing OrElse Not _params.Equals(Value) Then
                    _params = DirectCast(Value, HttpRequestTaskParams)
                    NotifyPropertyChanged("Params")
                End If
            End Set
        End Property

        Private _params As HttpRequestTaskParams

        ''' <summary>
        ''' CanBeCancelled is False because the work is a single awaited send with no cancellation
        ''' token passed to it.
        ''' </summary>
        Public Sub New(
            ByVal creator As MyriadUser,
            ByVal database As MyriadDatabase,
            ByVal directory As DirectoryDatabase)
            MyBase.New(creator, database, directory)

            Title = GeneralResources.SendHttpRequestText
            CanBeCancelled = False
        End Sub

        ''' <summary>
        ''' The Description texts hold the scheme prefix, but DoTaskWorkAsync uses the member name
        ''' through ToString instead.
        ''' </summary>
        Public Enum HttpProtocolEnum
            <Description("http://")>
            Http = 0
            <Description("https://")>
            Https = 1
        End Enum

        ''' <summary>
        ''' DoTaskWorkAsync maps Get to HttpMethod.Get and treats any other value as Post.
        ''' </summary>
        Public Enum RequestTypeEnum
            <Description("GET")>
            [Get] = 0
            <Description("POST")>
            Post = 1
        End Enum

        Public Class HttpRequestTaskParams
            Inherits MyriadTaskParamsBase

            Private _RequestType As RequestTypeEnum = RequestTypeEnum.[Get]
            Private _Url As String
            Private _Protocol As HttpProtocolEnum = HttpProtocolEnum.Http
            ''' <summary>
            ''' Port is independent of Protocol, so choosing Https leaves the port at 80 unless Port
            ''' is also set.
            ''' </summary>
            Private _Port As Integer = 80
            Private _PostBody As String
            Private _RequireCredentials As Boolean
            Private _Username As String
            Private _Password As String
            Private _BearerToken As String
            Private _XApiKey As String

            Public Property RequestType As RequestTypeEnum
                Get
                    Return _RequestType
                End Get
                Set(ByVal value As RequestTypeEnum)
                    ' IsPostType is derived from RequestType, so both notifications are raised
                    ' whenever the method changes.
                    If Not _RequestType.Equals(value) Then
                        _RequestType = value
                        NotifyPropertyChanged("RequestType")
                        NotifyPropertyChanged("IsPostType")
                    End If
                End Set
            End Property

            Public ReadOnly Property IsPostType As Boolean
                Get
                    Return RequestType = RequestTypeEnum.Post
                End Get
            End Property

            Public Property Url As String
                Get
                    Return _Url
                End Get
                Set(ByVal value As String)
                    ' When the stored value is Nothing, even assigning Nothing again raises a
                    ' notification. The other string setters follow the same pattern.
                    If _Url Is Nothing OrElse Not _Url.Equals(value) Then
                        _Url = value
                        NotifyPropertyChanged("Url")
                    End If
                End Set
            End Property

            Public Property Protocol As HttpProtocolEnum
                Get
                    Return _Protocol
                End Get
                Set(ByVal value As HttpProtocolEnum)
                    If Not _Protocol.Equals(value) Then
                        _Protocol = value
                        NotifyPropertyChanged("Protocol")
                    End If
                End Set
            End Property

            Public Property Port As Integer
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

            Public Property PostBody As String
                Get
                    Return _PostBody
                End Get
                Set(ByVal value As String)
                    If _PostBody Is Nothing OrElse Not _PostBody.Equals(value) Then
                        _PostBody = value
                        NotifyPropertyChanged("PostBody")
                    End If
                End Set
            End Property

            Public Property RequireCredentials As Boolean
                Get
                    Return _RequireCredentials
                End Get
                Set(ByVal value As Boolean)
                    If Not _RequireCredentials.Equals(value) Then
                        _RequireCredentials = value
                        NotifyPropertyChanged("RequireCredentials")
                    End If
                End Set
            End Property

            Public Property Username As String
                Get
                    Return _Username
                End Get
                Set(ByVal value As String)
                    If _Username Is Nothing OrElse Not _Username.Equals(value) Then
                        _Username = value
                        NotifyPropertyChanged("Username")
                    End If
                End Set
            End Property

            Public Property Password As String
                Get
                    Return _Password
                End Get
                Set(ByVal value As String)
                    If _Password Is Nothing OrElse Not _Password.Equals(value) Then
                        _Password = value
                        NotifyPropertyChanged("Password")
                    End If
                End Set
            End Property

            Public Property BearerToken As String
                Get
                    Return _BearerToken
                End Get
                Set(ByVal value As String)
                    If _BearerToken Is Nothing OrElse Not _BearerToken.Equals(value) Then
                        _BearerToken = value
                        NotifyPropertyChanged("BearerToken")
                    End If
                End Set
            End Property

            Public Property XApiKey As String
                Get
                    Return _XApiKey
                End Get
                Set(ByVal value As String)
                    If _XApiKey Is Nothing OrElse Not _XApiKey.Equals(value) Then
                        _XApiKey = value
                        NotifyPropertyChanged("XApiKey")
                    End If
                End Set
            End Property

            ''' <summary>
            ''' Each value passes through its property setter, so change notifications fire. Calling
            ''' this twice without DecryptPasswords in between encrypts the already encrypted text
            ''' again.
            ''' </summary>
            Public Sub EncryptPasswords()
                Password = CryptoAES.Encrypt(Password, HttpRequestTaskCryptoPassword, HttpRequestTaskCryptoSalt, HttpRequestTaskCryptoInitVector)
                BearerToken = CryptoAES.Encrypt(BearerToken, HttpRequestTaskCryptoPassword, HttpRequestTaskCryptoSalt, HttpRequestTaskCryptoInitVector)
                XApiKey = CryptoAES.Encrypt(XApiKey, HttpRequestTaskCryptoPassword, HttpRequestTaskCryptoSalt, HttpRequestTaskCryptoInitVector)
            End Sub

            ''' <summary>
            ''' DoTaskWorkAsync sends Password, BearerToken and XApiKey exactly as stored, without
            ''' decrypting them itself.
            ''' </summary>
            Public Sub DecryptPasswords()
                Password = CryptoAES.Decrypt(Password, HttpRequestTaskCryptoPassword, HttpRequestTaskCryptoSalt, HttpRequestTaskCryptoInitVector)
                BearerToken = CryptoAES.Decrypt(BearerToken, HttpRequestTaskCryptoPassword, HttpRequestTaskCryptoSalt, HttpRequestTaskCryptoInitVector)
                XApiKey = CryptoAES.Decrypt(XApiKey, HttpRequestTaskCryptoPassword, HttpRequestTaskCryptoSalt, HttpRequestTaskCryptoInitVector)
            End Sub

        End Class

        ''' <summary>
        ''' Builds and sends the request. On success it returns True, with TaskResult holding the
        ''' status code. Any exception, including a non-2xx status, is caught, so the method itself
        ''' returns False instead of throwing.
        ''' </summary>
        Protected Overrides Async Function DoTaskWorkAsync() As Task(Of BooleanResult)

            SetStatus(TaskStatusEnum.Running)
            SetProgress(0) 'This Is a quick final task. No incremental progress To report (could make more granular progress if desired)

            Dim result As BooleanResult = Nothing

            Try

                ' UriBuilder keeps the host and path from Url but overwrites its scheme and port.
                ' For example, a Url of example.org/api with Https and port 8443 targets port 8443
                ' over the Https scheme.
                Dim builder As New UriBuilder(_params.Url)
                builder.Scheme = _params.Protocol.ToString()
                builder.Port = _params.Port

                Using message As New HttpRequestMessage()

                    message.RequestUri = builder.Uri

                    If _params.RequestType = RequestTypeEnum.[Get] Then
                        message.Method = HttpMethod.Get
                    Else
                        message.Method = HttpMethod.Post
                    End If

                    If _params.RequestType = RequestTypeEnum.Post Then
                        ' A Nothing body is sent as empty UTF-8 content so POST always carries a
                        ' Content object.
                        message.Content = New StringContent(If(_params.PostBody, ""), Encoding.UTF8)
                    End If

                    If _params.RequireCredentials Then
                        Dim creds As String = _params.Password
                        ' The header value is Base64 of "username:password". For example, username
                        ' u and password p give "u:p", which is sent as Basic dTpw.
                        Dim userpass As String = String.Format("{0}:{1}", _params.Username, creds)
                        Dim encoded As String = Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(userpass), Base64FormattingOptions.None)
                        message.Headers.Authorization = New Headers.AuthenticationHeaderValue("Basic", encoded)
                    End If

                    ' In VB string comparison, Nothing counts as empty, so this is true only for a
                    ' non-empty token. Because Authorization is simply reassigned, a bearer token
                    ' replaces any Basic header set just above.
                    If _params.BearerToken > "" Then
                        message.Headers.Authorization = New Headers.AuthenticationHeaderValue(
                            "Bearer", _params.BearerToken)
                    End If

                    If _params.XApiKey > "" Then
                        message.Headers.Add("X-API-Key", _params.XApiKey)
                    End If

                    ' This is a static, process-wide setting that is replaced on every run. The
                    ' callback accepts a certificate only when no SSL policy errors were reported.
                    ServicePointManager.ServerCertificateValidationCallback = AddressOf ServerCertCallback

                    ' ResponseHeadersRead returns once the headers arrive, because only the status
                    ' code is used and the body is never read.
                    Using response As HttpResponseMessage = Await HttpController.Instance.SendAsync(message, HttpCompletionOption.ResponseHeadersRead)

                        ' The status code is stored before EnsureSuccessStatusCode, so a 404
                        ' leaves TaskResult at 404 even though that call then throws and the catch
                        ' block runs.
                        TaskResult = New IntegerResult(CInt(response.StatusCode))

                        response.EnsureSuccessStatusCode()
                        result = BooleanResult.TrueResult()

                    End Using

                End Using

                SetStatus(TaskStatusEnum.Finished)

            Catch e As Exception
                AppendException2(e)
                result = New BooleanResult(False, e)
                ' A code of 0 is stored only when no response status was recorded, for example
                ' when the URI is invalid or the connection fails.
                If TaskResult Is Nothing Then
                    TaskResult = New IntegerResult(0, e)
                End If
                SetStatusWithException(TaskStatusEnum.Faulted, e)
            End Try

            Return result
        End Function

        ''' <summary>
        ''' The parameters are validated and stored here, before DoTaskWorkAsync can read _params.
        ''' Failures come back as a BooleanResult built from the exception rather than being thrown.
        ''' </summary>
        Protected Overrides Async Function DoPrepareWorkAsync(ByVal params As MyriadTaskParamsBase) As Task(Of BooleanResult)
            Try

                _params = EnsureParamsValid(Of HttpRequestTaskParams)(params)

                SetStatus(TaskStatusEnum.Prepared)
                ' This await lets the method keep the Async signature the base class requires,
                ' even though it has no asynchronous work of its own.
                Await Task.CompletedTask
                Return BooleanResult.TrueResult()

            Catch e As Exception
                Return New BooleanResult(e)
            End Try
        End Function

        Private Function ServerCertCallback(ByVal sender As Object, ByVal certificate As X509Certificate, ByVal chain As X509Chain, ByVal sslPolicyErrors As SslPolicyErrors) As Boolean
            Return sslPolicyErrors = SslPolicyErrors.None
        End Function

    End Class

End Namespace
