' A small stand-in for the Mixcloud API (me/ and upload/), listening on 127.0.0.1, so the
' publisher's requests can be followed without the real service.
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Threading

Namespace Publishing6
    Public NotInheritable Class StandInMixcloudServer
        Implements IDisposable

        ''' <summary>One part of a multipart upload: its text, or its bytes with the file name.</summary>
        Public Class FormPart
            Public Property FileName As String
            Public Property Bytes As Byte()
            Public ReadOnly Property Text As String
                Get
                    Return Encoding.UTF8.GetString(Bytes)
                End Get
            End Property
        End Class

        Public Class RecordedRequest
            Public Property Method As String
            Public Property Path As String
            Public Property Form As New Dictionary(Of String, FormPart)
        End Class

        Private ReadOnly _Listener As New HttpListener()
        Private ReadOnly _Requests As New List(Of RecordedRequest)

        Public ReadOnly Property BaseUrl As String
        ''' <summary>The token that me/ and upload/ accept.</summary>
        Public Property AcceptedToken As String = "token-1"
        Public Property UploadStatus As Integer = 200
        Public Property UploadAnswer As String = "{""result"": {""success"": true, ""message"": ""Uploaded"", ""key"": ""/studio/show/""}}"

        Public Sub New()
            Dim probe As New TcpListener(IPAddress.Loopback, 0)
            probe.Start()
            Dim port = CType(probe.LocalEndpoint, IPEndPoint).Port
            probe.Stop()
            BaseUrl = $"http://127.0.0.1:{port}/"
            _Listener.Prefixes.Add(BaseUrl)
            _Listener.Start()
            Task.Run(AddressOf ServeAsync)
        End Sub

        Public ReadOnly Property Requests As List(Of RecordedRequest)
            Get
                SyncLock _Requests
                    Return _Requests.ToList()
                End SyncLock
            End Get
        End Property

        Private Async Function ServeAsync() As Task
            While _Listener.IsListening
                Dim context As HttpListenerContext
                Try
                    context = Await _Listener.GetContextAsync()
                Catch ex As Exception
                    Return
                End Try
                Try
                    Handle(context)
                Catch ex As Exception
                    context.Response.StatusCode = 500
                    context.Response.Close()
                End Try
            End While
        End Function

        Private Sub Handle(context As HttpListenerContext)
            Dim req = context.Request
            Dim body As Byte()
            Using ms As New IO.MemoryStream
                req.InputStream.CopyTo(ms)
                body = ms.ToArray
            End Using
            Dim recorded As New RecordedRequest With {.Method = req.HttpMethod, .Path = req.Url.AbsolutePath}
            If req.ContentType IsNot Nothing AndAlso req.ContentType.StartsWith("multipart/form-data") Then
                recorded.Form = ReadForm(body, req.ContentType)
            End If
            SyncLock _Requests
                _Requests.Add(recorded)
            End SyncLock

            Dim token = req.QueryString("access_token")
            If token <> AcceptedToken Then
                Reply(context, 401, "{""error"": {""type"": ""OAuthException"", ""message"": ""Invalid access token""}}")
            ElseIf recorded.Path = "/me/" AndAlso req.HttpMethod = "GET" Then
                Reply(context, 200, "{""username"": ""studio"", ""name"": ""The Studio""}")
            ElseIf recorded.Path = "/upload/" AndAlso req.HttpMethod = "POST" Then
                Reply(context, UploadStatus, UploadAnswer)
            Else
                Reply(context, 404, "{}")
            End If
        End Sub

        Private Shared Sub Reply(context As HttpListenerContext, status As Integer, json As String)
            Dim bytes = Encoding.UTF8.GetBytes(json)
            context.Response.StatusCode = status
            context.Response.ContentType = "application/json"
            context.Response.ContentLength64 = bytes.Length
            context.Response.OutputStream.Write(bytes, 0, bytes.Length)
            context.Response.Close()
        End Sub

        ''' <summary>Splits a multipart/form-data body into its parts by name.</summary>
        Private Shared Function ReadForm(body As Byte(), contentType As String) As Dictionary(Of String, FormPart)
            Dim form As New Dictionary(Of String, FormPart)
            Dim boundary = Regex.Match(contentType, "boundary=""?([^"";]+)""?").Groups(1).Value
            ' Latin-1 maps each byte to one character, so positions in the text are positions in the bytes.
            Dim latin1 = Encoding.GetEncoding(28591)
            Dim text = latin1.GetString(body)
            For Each piece In text.Split({"--" & boundary}, StringSplitOptions.None)
                Dim headerEnd = piece.IndexOf(vbCrLf & vbCrLf)
                If headerEnd < 0 Then Continue For
                Dim headers = piece.Substring(0, headerEnd)
                Dim name = Regex.Match(headers, "name=""?([^"";\r\n]+)""?").Groups(1).Value
                Dim fileName = Regex.Match(headers, "filename=""?([^"";\r\n]+)""?").Groups(1).Value
                Dim value = piece.Substring(headerEnd + 4)
                If value.EndsWith(vbCrLf) Then value = value.Substring(0, value.Length - 2)
                form(name) = New FormPart With {.FileName = fileName, .Bytes = latin1.GetBytes(value)}
            Next
            Return form
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            Try
                _Listener.Stop()
                _Listener.Close()
            Catch ex As Exception
            End Try
        End Sub
    End Class
End Namespace
