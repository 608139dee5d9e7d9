Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports PublicDataClient = GaldeLio.MyriadDatabaseCore6.MyriadPublicData
Imports Xunit

Namespace MyriadDatabaseCore6

    ''' <summary>
    ''' The artist group collections are read from the public data service, here a small HTTP
    ''' listener on 127.0.0.1 that answers each path with the JSON it was given.
    ''' </summary>
    <Collection("PublicDataService")>
    Public Class PublicDataArtistGroupsTests
        Implements IDisposable

        Private ReadOnly _Listener As HttpListener
        Private ReadOnly _Answers As New Dictionary(Of String, String)
        Private ReadOnly _OriginalUrl As String = PublicDataClient.ServiceLocationUrl

        Public Sub New()
            Dim probe As New TcpListener(IPAddress.Loopback, 0)
            probe.Start()
            Dim port = CType(probe.LocalEndpoint, IPEndPoint).Port
            probe.Stop()
            _Listener = New HttpListener()
            _Listener.Prefixes.Add($"http://127.0.0.1:{port}/")
            _Listener.Start()
            PublicDataClient.ServiceLocationUrl = $"http://127.0.0.1:{port}"
            Dim unused = Task.Run(AddressOf AnswerLoop)
        End Sub

        Private Sub AnswerLoop()
            While _Listener.IsListening
                Dim context As HttpListenerContext
                Try
                    context = _Listener.GetContext()
                Catch ex As Exception
                    Return
                End Try
                Dim json As String = Nothing
                If _Answers.TryGetValue(context.Request.Url.AbsolutePath, json) Then
                    Dim body = Encoding.UTF8.GetBytes(json)
                    context.Response.ContentType = "application/json"
                    context.Response.OutputStream.Write(body, 0, body.Length)
                Else
                    context.Response.StatusCode = 404
                End If
                context.Response.Close()
            End While
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            PublicDataClient.ServiceLocationUrl = _OriginalUrl
            _Listener.Stop()
        End Sub

        <Fact>
        Public Async Function CollectionsAndTheChosenCollectionsGroupsAreRead() As Task
            _Answers("/api/ArtistGroups/ReadCollections") = "[{""CollectionId"":3,""Name"":""UK Bands"",""Culture"":""en-GB""}]"
            _Answers("/api/ArtistGroups/ReadCollection/3") =
                "{""CollectionId"":3,""Name"":""UK Bands"",""ArtistGroups"":[{""Name"":""Wings"",""ArtistNames"":[""Paul McCartney"",""Wings""],""Guid"":""6f1c2d3e-0000-4000-8000-000000000001""}]}"
            Dim publicData As New PublicDataClient(Nothing)

            Dim collections = Await publicData.ReadAvailableArtistGroupCollectionsAsync()
            Dim collection = Await publicData.ReadArtistGroupCollectionAsync(collections.Result.Single().CollectionId)

            Assert.Equal("UK Bands", collections.Result.Single().Name)
            Dim group = collection.Result.ArtistGroups.Single()
            Assert.Equal("Wings", group.Name)
            Assert.Equal({"Paul McCartney", "Wings"}, group.ArtistNames)
            Assert.Equal(New Guid("6f1c2d3e-0000-4000-8000-000000000001"), group.Guid)
        End Function

        <Fact>
        Public Async Function AnUnansweredCollectionIsAFailureWithAMessage() As Task
            Dim publicData As New PublicDataClient(Nothing)

            Dim collection = Await publicData.ReadArtistGroupCollectionAsync(99)

            Assert.Null(collection.Result)
            Assert.Contains("404", collection.FailOrExceptionMessage)
        End Function

    End Class

End Namespace
