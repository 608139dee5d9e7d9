' Looks up the selected artist by name through the music API and copies the first Wikipedia page
' and Bluesky handle found among the matches onto the parent item. When a full database is
' attached and auto-update is enabled, each non-blank value is also written as external info for
' the selected artist ID. The flags on the item record which writes succeeded.
Imports System.ComponentModel
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.OneMusicApi
Imports GaldeLio.MyriadMediaEngineCore6

Namespace SmartInfo
Partial Public Class SmartInfoEngine
    Implements INotifyPropertyChanged, IDisposable

#Region " Find Next Step "

    Partial Friend NotInheritable Class ArtistLookup
        ''' <summary>
        ''' Returns False if cancellation was requested or nothing matched, and True otherwise, even
        ''' when no page or handle was found.
        ''' </summary>
        Friend Async Function LookUpArtistAsync() As Task(Of Boolean)
            Dim searchResult As List(Of Artist) = Nothing

            ' The token is checked before and after the API call, so a cancelled run skips both
            ' the network request and the item updates.
            If Me.Parent.Worker.CancelToken.IsCancellationRequested Then
                Return False
            End If

            If searchResult Is Nothing OrElse searchResult.Count = 0 Then
                ' Matches are filtered by the configured minimum certainty, and the same
                ' cancellation token is passed to the search.
                searchResult = Await Api.GetArtistsAsync(Me.Parent.Item.SelectedArtistName, False, Me.Parent.Worker.Engine._Settings.SearchMinimumCertainty, Me.Parent.Worker.CancelToken, True)
            End If

            If Me.Parent.Worker.CancelToken.IsCancellationRequested Then
                Return False
            End If

            If searchResult IsNot Nothing AndAlso searchResult.Count > 0 Then

                ' Get WikipediaPage URL if available
                If Me.GetWikipediaPage Then
                    ' In Visual Basic a Nothing string compares equal to "", so `> ""` keeps only
                    ' non-empty values. If no match has one, FirstOrDefault clears the item's page
                    ' to Nothing.
                    Me.Parent.Item.WikipediaPage = searchResult.Where(Function(a) a.GetWikipediaPage > "").Select(Function(a) a.GetWikipediaPage).FirstOrDefault
                    ' A blank or missing page is never written, so the saved flag stays unchanged.
                    If Me.Parent.Worker.Engine._MyriadDatabaseFull IsNot Nothing AndAlso Me.Parent.Worker.Engine._Settings.AutoUpdateDatabase AndAlso Not String.IsNullOrWhiteSpace(Me.Parent.Item.WikipediaPage) Then
                        Dim saved = Await Me.Parent.Worker.Engine._MyriadDatabaseFull.Media.WriteArtistExternalInfoAsync(Me.Parent.Item.SelectedArtistId, ArtistExternalInfo.ExternalInfoTypesEnum.Wikipedia, Me.Parent.Item.WikipediaPage)
                        ' The saved flag is set only on success, and a failed write leaves it as
                        ' it was.
                        If GaldeLio.Common6.CommonMethods.IsSuccess(saved) Then
                            Me.Parent.Item.WikipediaPageSavedInDatabase = True
                        End If
                    End If
                End If

                ' Get Bluesky Handle if available
                If Me.GetBlueskyHandle Then
                    ' The Bluesky handle follows the same first-non-empty rule, and its save is
                    ' gated the same way as the Wikipedia page.
                    Me.Parent.Item.BlueskyHandle = searchResult.Where(Function(a) a.GetBlueskyHandle > "").Select(Function(a) a.GetBlueskyHandle).FirstOrDefault
                    If Me.Parent.Worker.Engine._MyriadDatabaseFull IsNot Nothing AndAlso Me.Parent.Worker.Engine._Settings.AutoUpdateDatabase AndAlso Not String.IsNullOrWhiteSpace(Me.Parent.Item.BlueskyHandle) Then
                        Dim saved = Await Me.Parent.Worker.Engine._MyriadDatabaseFull.Media.WriteArtistExternalInfoAsync(Me.Parent.Item.SelectedArtistId, ArtistExternalInfo.ExternalInfoTypesEnum.BlueskySocialId, Me.Parent.Item.BlueskyHandle)
                        If GaldeLio.Common6.CommonMethods.IsSuccess(saved) Then
                            Me.Parent.Item.BlueskyHandleSavedInDatabase = True
                        End If
                    End If
                End If

            Else
                Return False
            End If

            Return True
        End Function
    End Class

#End Region

End Class
End Namespace
