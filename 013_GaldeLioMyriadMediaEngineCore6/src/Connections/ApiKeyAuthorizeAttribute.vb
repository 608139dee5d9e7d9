Imports System.Net
Imports System.Net.Http
Imports System.Security.Claims
Imports System.Security.Principal
Imports System.Threading
Imports System.Threading.Tasks
Imports System.Web.Http
Imports System.Web.Http.Filters


Namespace Connections
Public Class AuthorizeByApiKeyAttribute
    Inherits Attribute
    Implements IAuthenticationFilter

    ' Keep 'static' lists for each of the two API key lists for read and write permissions
    ' This is a relatively scamdenous practice that would not be considered secure had it not
    ' been for the fact that these keys are essential plain-text in the Management Settings.
    ' Therefore, if any MMS user was inclined to do bad things, they could simply look in the 
    ' Management Settings. However if that were the case, then long before that, they'd already 
    ' have access to the MME token sign-in password

    Public Shared ReadOnly ReadAuthorizationApiKeys As New List(Of String)
    Public Shared ReadOnly WriteAuthorizationApiKeys As New List(Of String)

    Public Property NeedsWritePermission As Boolean

    Public ReadOnly Property AllowMultiple As Boolean Implements IFilter.AllowMultiple
        Get
            Return False
        End Get
    End Property

    Public Function AuthenticateAsync(context As HttpAuthenticationContext, cancellationToken As CancellationToken) As Task Implements IAuthenticationFilter.AuthenticateAsync
        Dim apiKeys As IEnumerable(Of String) = Nothing
        Dim relevantApiKeys As List(Of String) = If(NeedsWritePermission, WriteAuthorizationApiKeys, ReadAuthorizationApiKeys)

        ' Only validate API key if any are present
        If (relevantApiKeys.Count = 0) OrElse (context.Request.Headers.TryGetValues("X-API-Key", apiKeys) AndAlso apiKeys.Intersect(relevantApiKeys).Any()) Then

            ' Make Owin think we have logged in.
            context.Principal = New ClaimsPrincipal(New ClaimsIdentity("Negotiate"))
        Else
            context.ErrorResult = New AuthenticationFailureResult("Invalid or Missing API Key", context.Request)
        End If

        Return Task.CompletedTask
    End Function

    Public Function ChallengeAsync(context As HttpAuthenticationChallengeContext, cancellationToken As CancellationToken) As Task Implements IAuthenticationFilter.ChallengeAsync
        Return Task.CompletedTask
    End Function

End Class

Public Class AuthenticationFailureResult
    Implements IHttpActionResult

    Public Property ReasonPhrase As String

    Public Property Request As HttpRequestMessage

    Public Sub New(reasonPhrase As String, request As HttpRequestMessage)
        Me.ReasonPhrase = reasonPhrase
        Me.Request = request
    End Sub

    Public Function ExecuteAsync(cancellationToken As CancellationToken) As Task(Of HttpResponseMessage) Implements IHttpActionResult.ExecuteAsync
        Return Task.FromResult(Execute())
    End Function

    Private Function Execute() As HttpResponseMessage
        Return New HttpResponseMessage(HttpStatusCode.Unauthorized) With {
        .RequestMessage = Request,
        .ReasonPhrase = ReasonPhrase
    }
    End Function
End Class

End Namespace
