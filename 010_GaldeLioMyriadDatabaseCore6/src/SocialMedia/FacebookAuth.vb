Imports System.Collections.Generic
Imports Facebook
Imports Newtonsoft.Json.Linq

Namespace SocialMedia

    ''' <summary>
    ''' Checks tokens against the Facebook Graph API and lists the pages a user's token can reach.
    ''' </summary>
    Public Class FacebookAuth

        Public Const FACEBOOK_CONSUMER_KEY As String = "YOUR_FACEBOOK_APP_ID"
        Public Const FACEBOOK_CONSUMER_SECRET As String = "YOUR_FACEBOOK_APP_SECRET"

        Private _AppKey As String
        Private _AppSecret As String

        Private _FacebookClient As FacebookClient

        Public Sub New(ByVal appKey As String, ByVal appSecret As String)
            _AppKey = appKey
            _AppSecret = appSecret

        End Sub

        Public Function CheckToken(ByVal token As String, ByVal pageId As String) As Boolean
            Try

                ' The client is created once and reused. AcquirePages replaces it with a
                ' token-bound client, which later checks then use.
                If _FacebookClient Is Nothing Then
                    _FacebookClient = New FacebookClient
                    _FacebookClient.AppId = _AppKey
                    _FacebookClient.AppSecret = _AppSecret
                End If

                ' App access token in the "appId|appSecret" form that debug_token accepts.
                Dim debugResponse As String = String.Format("{0}|{1}", _AppKey, _AppSecret)
                Dim response As IDictionary(Of String, Object) = DirectCast(_FacebookClient.Get("debug_token", New With {.input_token = token, .access_token = debugResponse}), IDictionary(Of String, Object))
                'True, false or error
                Dim valid As Boolean = Convert.ToBoolean(DirectCast(response("data"), IDictionary(Of String, Object))("is_valid"))

                If valid Then
                    'Check we have page access and get a long lived access token
                    Dim response2 As IDictionary(Of String, Object) = DirectCast(_FacebookClient.Get(String.Format("{0}", pageId), New With {.fields = "access_token", .access_token = token}), IDictionary(Of String, Object))

                    ' A page request or response without access_token throws, so a valid token
                    ' without page access still returns False.
                    Dim longLivedToken As String = response2("access_token").ToString
                    'Currently discarding the access token - for internal page or own app we should use the standard (1 hour duration) read permission code
                End If

                Return valid
            Catch ex As Exception
                ' Any failure, including a response without "data", is logged and reported as
                ' False.
                AppendException(ex)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Gets available pages that user can access, using specified app, access token and app secret
        ''' </summary>
        Public Function AcquirePages(ByVal token As String) As List(Of OCP.SocialMedia.FacebookPageDescriptor)

            Dim count As Integer
            ' The list is only created when the first page is added, after count has been set, so
            ' count gives its capacity.
            Dim pagesToReturn As New Lazy(Of List(Of OCP.SocialMedia.FacebookPageDescriptor))(Function() New List(Of OCP.SocialMedia.FacebookPageDescriptor)(count))

            _FacebookClient = New FacebookClient(token)
            _FacebookClient.AppId = _AppKey
            _FacebookClient.AppSecret = _AppSecret

            ' Every top-level property of the response is scanned, but only "data" is read.
            ' Others, such as paging, are ignored.
            Dim rawPages As IJEnumerable(Of JToken) = JObject.Parse(_FacebookClient.Get(Of Object)(String.Format("/me/accounts?app_secret={0}", _AppSecret)).ToString).Children()
            For Each page As JProperty In rawPages
                Select Case page.Name
                    Case "data"
                        Dim rawData As IEnumerable(Of JToken) = page.Value.Children(Of JToken)()
                        'Assume we will only be logged in once
                        count = rawData.Count
                        For Each detail In rawData
                            Dim p As New OCP.SocialMedia.FacebookPageDescriptor
                            ' The id is read as a number and formatted back, so a non-numeric id
                            ' throws.
                            p.PageId = CStr(detail.Value(Of Decimal)("id"))
                            p.PageName = detail.Value(Of String)("name")
                            p.AccessToken = detail.Value(Of String)("access_token")
                            p.ExpiryDateUtc = Now.AddDays(60).ToUniversalTime  'Actually 24 hours according to the docs, but that's no good for automation tools
                            pagesToReturn.Value.Add(p)
                        Next
                End Select
            Next

            ' Returns Nothing rather than an empty list when the response lists no pages.
            If pagesToReturn.IsValueCreated Then
                Return pagesToReturn.Value
            End If

            Return Nothing

        End Function

    End Class

End Namespace
