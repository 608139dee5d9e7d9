Imports System.ComponentModel
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.OneMusicApi
Imports GaldeLio.MyriadMediaEngineCore6

Namespace SmartInfo
Partial Public Class SmartInfoEngine
    Implements INotifyPropertyChanged, IDisposable

#Region " Find Next Step "

    Partial Friend NotInheritable Class ash
        ''' <summary>
        ''' Looks up the selected artist and fills in the encyclopedia page and Bluesky handle.
        ''' Returns False on cancellation or when no artist is found.
        ''' </summary>
        Friend Async Function qie() As Task(Of Boolean)
            Dim searchResult As List(Of Artist) = Nothing

            If Me.qid.qhw.qhr.IsCancellationRequested Then
                Return False
            End If

            If searchResult Is Nothing OrElse searchResult.Count = 0 Then
                searchResult = Await Api.GetArtistsAsync(Me.qid.qhv.SelectedArtistName, False, Me.qid.qhw.qhu._Settings.SearchMinimumCertainty, Me.qid.qhw.qhr, True)
            End If

            ' Checked again after the search so a cancelled lookup never changes the item or
            ' writes to the database.
            If Me.qid.qhw.qhr.IsCancellationRequested Then
                Return False
            End If

            If searchResult IsNot Nothing AndAlso searchResult.Count > 0 Then

                ' Get WikipediaPage URL if available
                If Me.qhx Then
                    ' VB treats a Nothing string as equal to "", so this skips artists without a
                    ' page. The first match in result order wins.
                    Me.qid.qhv.WikipediaPage = searchResult.Where(Function(a) a.GetWikipediaPage > "").Select(Function(a) a.GetWikipediaPage).FirstOrDefault
                    If Me.qid.qhw.qhu._MyriadDatabaseFull IsNot Nothing AndAlso Me.qid.qhw.qhu._Settings.AutoUpdateDatabase AndAlso Not String.IsNullOrWhiteSpace(Me.qid.qhv.WikipediaPage) Then
                        Dim saved = Await Me.qid.qhw.qhu._MyriadDatabaseFull.Media.WriteArtistExternalInfoAsync(Me.qid.qhv.SelectedArtistId, ArtistExternalInfo.ExternalInfoTypesEnum.Wikipedia, Me.qid.qhv.WikipediaPage)
                        ' The saved flag is set only on success. A failed write still lets the
                        ' method return True.
                        If GaldeLio.Common6.CommonMethods.IsSuccess(saved) Then
                            Me.qid.qhv.WikipediaPageSavedInDatabase = True
                        End If
                    End If
                End If

                ' Get Bluesky Handle if available
                If Me.qhy Then
                    Me.qid.qhv.BlueskyHandle = searchResult.Where(Function(a) a.GetBlueskyHandle > "").Select(Function(a) a.GetBlueskyHandle).FirstOrDefault
                    If Me.qid.qhw.qhu._MyriadDatabaseFull IsNot Nothing AndAlso Me.qid.qhw.qhu._Settings.AutoUpdateDatabase AndAlso Not String.IsNullOrWhiteSpace(Me.qid.qhv.BlueskyHandle) Then
                        Dim saved = Await Me.qid.qhw.qhu._MyriadDatabaseFull.Media.WriteArtistExternalInfoAsync(Me.qid.qhv.SelectedArtistId, ArtistExternalInfo.ExternalInfoTypesEnum.BlueskySocialId, Me.qid.qhv.BlueskyHandle)
                        If GaldeLio.Common6.CommonMethods.IsSuccess(saved) Then
                            Me.qid.qhv.BlueskyHandleSavedInDatabase = True
                        End If
                    End If
                End If

            Else
                ' An empty result returns False, the same as cancellation.
                Return False
            End If

            Return True
        End Function
    End Class

#End Region

End Class
End Namespace
