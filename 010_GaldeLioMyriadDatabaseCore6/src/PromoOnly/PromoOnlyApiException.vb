' Carries an optional HTTP status code and the raw response body alongside the message and inner
' exception, so callers can inspect what a failed API call returned.
Option Strict On
Option Explicit On
Imports System.Net


Namespace PromoOnly
	Public Class PromoOnlyApiException
    Inherits Exception

    ''' <summary>HTTP status code.</summary>
    Public Property StatusCode As HttpStatusCode?

    ''' <summary>Raw response body / detail from API.</summary>
    Public Property ResponseBody As String

    Public Sub New(status As HttpStatusCode?, body As String, message As String, ex As Exception)
      MyBase.New(message, ex)
      StatusCode = status
      ResponseBody = body
    End Sub
  End Class
End Namespace
