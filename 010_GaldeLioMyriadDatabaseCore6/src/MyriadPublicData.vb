Imports System.Net.Http
Imports System.Threading.Tasks
Imports GaldeLio.Common6
Imports GaldeLio.MyriadPublicData.Core
Imports GaldeLio.MyriadPublicData.Core.Artists
Imports GaldeLio.MyriadPublicData.Core.Contribution
Imports Newtonsoft.Json

''' <summary>
''' The suite's public data service, read over HTTP at its service location: here, the AI system
''' prompts published for a language.
''' </summary>
Public Class MyriadPublicData

    ''' <summary>
    ''' Where the service is; its address by default.
    ''' </summary>
    Public Shared Property ServiceLocationUrl As String = ServiceInformation.ServiceLocationUrl

    Private ReadOnly _MyriadDatabase As MyriadDatabase

    Public Sub New(database As MyriadDatabase)
        _MyriadDatabase = database
    End Sub

    ''' <summary>
    ''' The system prompts published for the culture (for example "en-GB").
    ''' </summary>
    Public Async Function ReadAvailableAiSystemPromptsAsync(cultureCode As String) As Task(Of ObjectResult(Of List(Of MPDSystemPrompt)))
        Try
            Dim url = ServiceLocationUrl & ServiceInformation.ReadAiSystemPromptsByCultureUrl.Replace("{culture}", Uri.EscapeDataString(If(cultureCode, "")))
            Using response = Await WebUtilitiesShared.SharedHttpClient.GetAsync(url)
                If Not response.IsSuccessStatusCode Then
                    Return New ObjectResult(Of List(Of MPDSystemPrompt))(Nothing, $"{CInt(response.StatusCode)} {response.ReasonPhrase}")
                End If
                Dim json = Await response.Content.ReadAsStringAsync()
                Return New ObjectResult(Of List(Of MPDSystemPrompt))(If(JsonConvert.DeserializeObject(Of List(Of MPDSystemPrompt))(json), New List(Of MPDSystemPrompt)))
            End Using
        Catch ex As Exception
            Return New ObjectResult(Of List(Of MPDSystemPrompt)) With {.Exception = ex}
        End Try
    End Function

    ''' <summary>
    ''' Whether this database's artist groups are uploaded, anonymously, before collections are
    ''' downloaded; a database setting, off until the user agrees.
    ''' </summary>
    Public Property IsArtistGroupAutoUploadEnabled As Boolean
        Get
            Return _MyriadDatabase?.DatabaseSettings IsNot Nothing AndAlso _MyriadDatabase.DatabaseSettings("ArtistGroupAutoUploadEnabled", "False") = "True"
        End Get
        Set(value As Boolean)
            If _MyriadDatabase?.DatabaseSettings IsNot Nothing Then _MyriadDatabase.DatabaseSettings("ArtistGroupAutoUploadEnabled", "False") = value.ToString
        End Set
    End Property

    ''' <summary>
    ''' The artist group collections the service offers (id and name, no groups).
    ''' </summary>
    Public Function ReadAvailableArtistGroupCollectionsAsync() As Task(Of ObjectResult(Of List(Of MPDArtistGroupCollectionInfo)))
        Return ReadJsonAsync(Of List(Of MPDArtistGroupCollectionInfo))(ServiceInformation.ReadArtistGroupsCollectionsUrl,
                                                                       My.Resources.DatabaseResources.ListAvailableArtistGroupCollectionsCouldNotBeDownloadedPleaseWaitFewMinutesTryAgainText)
    End Function

    ''' <summary>
    ''' One collection with its artist groups.
    ''' </summary>
    Public Function ReadArtistGroupCollectionAsync(collectionId As Integer) As Task(Of ObjectResult(Of MPDArtistGroupCollection))
        Return ReadJsonAsync(Of MPDArtistGroupCollection)(ServiceInformation.ReadArtistGroupsCollectionUrl.Replace("{id}", collectionId.ToString),
                                                         My.Resources.DatabaseResources.SelectedArtistGroupCollectionCouldNotBeDownloadedPleaseWaitFewMinutesTryAgainText)
    End Function

    ''' <summary>
    ''' Uploads this database's artist groups (names and artists) as its contributions, registering
    ''' the database as a contributor the first time; its contributor Guid is kept in a database
    ''' setting. includeDeleted also sends the groups marked deleted.
    ''' </summary>
    Public Async Function UploadArtistGroupsAsync(includeDeleted As Boolean) As Task(Of BooleanResult)
        Try
            Dim contributorGuid As String = _MyriadDatabase.DatabaseSettings("PublicDataContributorGuid", "")
            If contributorGuid = "" Then
                Dim url = ServiceLocationUrl & ServiceInformation.RegisterContributorUrl.Replace("{name}", Uri.EscapeDataString(If(_MyriadDatabase.DatabaseName, ""))).
                    Replace("{reference}", Uri.EscapeDataString(_MyriadDatabase.DatabaseSettings.Guid.ToString)).
                    Replace("{culture}", Uri.EscapeDataString(Globalization.CultureInfo.CurrentCulture.Name))
                Using response = Await WebUtilitiesShared.SharedHttpClient.PostAsync(url, New StringContent(""))
                    If Not response.IsSuccessStatusCode Then Return New BooleanResult(False, $"{CInt(response.StatusCode)} {response.ReasonPhrase}")
                    Dim contributor = JsonConvert.DeserializeObject(Of MPDContributor)(Await response.Content.ReadAsStringAsync())
                    If contributor Is Nothing Then Return New BooleanResult(False, "No contributor was registered")
                    contributorGuid = contributor.Guid.ToString
                    _MyriadDatabase.DatabaseSettings("PublicDataContributorGuid", "") = contributorGuid
                End Using
            End If

            Dim groupsResult = Await _MyriadDatabase.Media.ReadAllArtistGroupsAsync(includeDeleted, True)
            If groupsResult?.Result Is Nothing Then Return New BooleanResult(False, groupsResult?.FailOrExceptionMessage)
            For Each group In groupsResult.Result
                Dim contribution As New Artists.MPDArtistGroup With {
                    .Name = group.ArtistGroupName, .Guid = group.Guid, .Culture = Globalization.CultureInfo.CurrentCulture.Name,
                    .ArtistNames = If(group.Artists, New List(Of ArtistInfo)).Select(Function(a) a.ArtistName).ToList}
                Dim url = ServiceLocationUrl & ServiceInformation.WriteContributedArtistGroupUrl.Replace("{contributorGuid}", contributorGuid)
                Using content As New StringContent(JsonConvert.SerializeObject(contribution), Text.Encoding.UTF8, "application/json")
                    Using response = Await WebUtilitiesShared.SharedHttpClient.PostAsync(url, content)
                        If Not response.IsSuccessStatusCode Then Return New BooleanResult(False, $"{CInt(response.StatusCode)} {response.ReasonPhrase}")
                    End Using
                End Using
            Next
            Return New BooleanResult(True)
        Catch ex As Exception
            Return New BooleanResult(False) With {.Exception = ex}
        End Try
    End Function

    Private Async Function ReadJsonAsync(Of T As Class)(relativeUrl As String, failMessage As String) As Task(Of ObjectResult(Of T))
        Try
            Using response = Await WebUtilitiesShared.SharedHttpClient.GetAsync(ServiceLocationUrl & relativeUrl)
                If Not response.IsSuccessStatusCode Then
                    Return New ObjectResult(Of T)(Nothing, $"{failMessage} ({CInt(response.StatusCode)} {response.ReasonPhrase})")
                End If
                Dim result = JsonConvert.DeserializeObject(Of T)(Await response.Content.ReadAsStringAsync())
                If result Is Nothing Then Return New ObjectResult(Of T)(Nothing, failMessage)
                Return New ObjectResult(Of T)(result)
            End Using
        Catch ex As Exception
            Return New ObjectResult(Of T)(Nothing, failMessage) With {.Exception = ex}
        End Try
    End Function

End Class
