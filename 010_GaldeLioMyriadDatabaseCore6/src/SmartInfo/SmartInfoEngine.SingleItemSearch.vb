' Looks up one media item's release data through the OneMusic API and writes what it finds back to
' the database. SearchForSingleAsync first runs up to two search passes to get a list of release
' results. It then mines that list in a fixed order: a cover image, the earliest release year, an
' ISRC and a MusicBrainz ID. Each of these is gated by its own Get flag on the search object, and
' the text fields collect into one WriteMultipleFieldsClass. The cancellation token on the parent
' worker is checked between the network steps. A False result means cancellation or no usable
' match, while True means the search found releases, even if nothing was written.
Imports System.IO
Imports System.Security
Imports System.Net
Imports System.Web
Imports System.Xml
Imports System.Windows.Forms
Imports System.Collections.Generic

Imports GaldeLio.Common6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadDatabaseCore6.AutoDiscoveryEx
Imports GaldeLio.MyriadDatabaseCore6.SmartInfo.OneStopMusicInfo
Imports GaldeLio.Common6.CustomManagedCrossDomainMarshal
Imports GaldeLio.MyriadDatabaseCore6.OneMusicApi
Imports Newtonsoft.Json
Imports CsvHelper
Imports CsvHelper.Configuration
Imports GaldeLio.MyriadDatabaseCore6.SmartInfo.AcoustID
Imports GaldeLio.MyriadDatabaseCore6.SmartInfo.MusicBrainz

Namespace SmartInfo
Partial Public Class SmartInfoEngine
    Implements System.ComponentModel.INotifyPropertyChanged, IDisposable

    Partial Friend NotInheritable Class SingleItemSearch

        ''' <summary>
        ''' This method populates a single item with data from an external source.
        ''' </summary>
        Friend Async Function SearchForSingleAsync() As Task(Of Boolean)
            'Get the search string
            Dim SearchString As String = Me.Parent.Item.ItemTitle
            'Declare the list to return from the API search
            Dim RecordsList As List(Of ReleaseResult) = Nothing
            ' Counts search passes; a second pass happens only when the first finds nothing and
            ' the title has a bracketed part to drop.
            Dim SearchPasses As Integer = 1
            ' Each pass tries the item's display artist first and then its selected artist, and
            ' exits as soon as either search returns at least one release.
            Do
                'Strip out anything in angled brackets and try again
                If SearchString > "" Then
                    ' On the second pass this removes the part that was turned from parentheses
                    ' into chevrons at the end of the first pass.
                    SearchString = MediaEngineCoreMethods.RemoveTextInChevrons(SearchString)
                End If
                'First try by artist name
                Dim ArtistName As String = Me.Parent.Item.DisplayBy
                ' An empty display artist skips this search, so RecordsList keeps its previous
                ' empty value and the selected-artist fallback below runs.
                If ArtistName > "" Then
                    RecordsList = Await GaldeLio.MyriadDatabaseCore6.OneMusicApi.Api.GetReleasesAsync(SearchString, ArtistName, True, Me.Parent.Worker.Engine._Settings.SearchMinimumCertainty, Me.Parent.Worker.CancelToken, True)
                End If
                ' A cancelled token ends the whole search with False rather than processing
                ' partial results.
                If Not Me.Parent.Worker.CancelToken.IsCancellationRequested Then
                    'If we fail and details include selected artist name then try that
                    If ((RecordsList Is Nothing) OrElse Not (RecordsList.Count > 0)) Then
                        ' This fallback runs even when the selected artist name is empty.
                        ArtistName = Me.Parent.Item.SelectedArtistName
                        RecordsList = Await GaldeLio.MyriadDatabaseCore6.OneMusicApi.Api.GetReleasesAsync(SearchString, ArtistName, True, Me.Parent.Worker.Engine._Settings.SearchMinimumCertainty, Me.Parent.Worker.CancelToken, True)
                    End If
                    If Not Me.Parent.Worker.CancelToken.IsCancellationRequested Then
                        'If we fail, remove brackets then try again twice
                        If ((RecordsList Is Nothing) OrElse (RecordsList.Count <= 0)) Then
                            ' Two failed passes are the limit, so the item is left unchanged.
                            If (SearchPasses = 2) Then
                                Return False
                            Else
                                If MediaEngCoreShared.IsMediaItemTitleBracketable(SearchString) Then
                                    SearchString = SearchString.Replace("(", "<").Replace(")", ">")
                                    Me.GetCopyrights = False
                                Else
                                    ' With no bracketed part, a retry would send the same title
                                    ' again, so the search gives up.
                                    Return False
                                End If
                            End If
                            ' The counter is now always 2 here, so the next pass runs.
                            SearchPasses += 1
                            If SearchPasses <= 2 Then
                                Continue Do
                            End If
                        End If
                        ' Reached only when the current pass returned releases, so RecordsList is
                        ' non-empty after the loop.
                        Exit Do
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            Loop

            'Create write fields class
            Dim NeedsImageRefresh As Boolean = False
            ' Collects every text field found below so that they are written to the database in a
            ' single call at the end.
            Dim WriteItemFields As New MyriadMedia.WriteMultipleFieldsClass

            'Only process if we got records from the search that occured above
            If RecordsList IsNot Nothing Then

                '------------------------------------'
                '              IMAGES                '
                '------------------------------------'
                If Me.GetImages Then

                    ' INTERNET PHOTOS
                    'Note that image added when item is imported and in engine if IAC is done.

                    'Here we get the best image of the lot and add it!
                    Dim TargetRelease As ReleaseResult = (From r In RecordsList Where r.HasImages Select r).FirstOrDefault
                    ' Only the first release that reports images is used; later releases are not
                    ' tried if it yields no usable URL.
                    If TargetRelease IsNot Nothing Then
                        'Get image types required from the preferred settings (maybe change later).
                        Dim ImageURL As String = ""
                        'OK so you want to add an image:
                        Dim ImageExesionType As String = Me.Parent.Worker.Engine._MyriadDatabaseBasic.DatabaseSettings.Media.DefaultImageFileExtension.ToLower
                        Dim ImageExtensionOverride As Boolean = False
                        ' The setting is lowercased for matching, so "JPG" in the settings still
                        ' selects the jpg branch.
                        Select Case ImageExesionType
                            Case "gif"
                                ImageURL = (From i In TargetRelease.Images Where i.Url.EndsWith("gif", StringComparison.CurrentCultureIgnoreCase) Select i.Url).FirstOrDefault
                            Case "jpg"
                                ' Both "jpeg" and "jpg" endings count as a jpg match.
                                ImageURL = (From i In TargetRelease.Images Where i.Url.EndsWith("jpeg", StringComparison.CurrentCultureIgnoreCase) Or i.Url.EndsWith("jpg", StringComparison.CurrentCultureIgnoreCase) Select i.Url).FirstOrDefault
                            Case "bmp"
                                ImageURL = (From i In TargetRelease.Images Where i.Url.EndsWith("bmp", StringComparison.CurrentCultureIgnoreCase) Select i.Url).FirstOrDefault
                        End Select
                        'If result is still blank then just take the first one.
                        If String.IsNullOrEmpty(ImageURL) Then
                            ' Reached when no preferred extension found a match. Falls back
                            ' to the first URL with no extension at all and flags its content type
                            ' for checking. An unlisted default extension leaves ImageURL blank,
                            ' so it falls back here too.
                            ImageURL = (From i In TargetRelease.Images Where (Path.GetExtension(i.Url) = "") Select i.Url).FirstOrDefault
                            ImageExtensionOverride = True
                        End If

                        'Download the file into memory
                        If ImageURL > "" Then
                            Using WebClient As New WebClient
                                Try
                                    ' The temp file keeps the URL's base name but always takes the
                                    ' database's default extension, which later decides the MIME
                                    ' type it is checked against.
                                    Dim DownloadedFilePath As String = Path.Combine(Path.GetTempPath, Path.GetFileNameWithoutExtension(ImageURL)) & "." & Me.Parent.Worker.Engine._MyriadDatabaseBasic.DatabaseSettings.Media.DefaultImageFileExtension
                                    BRDebug.Append(String.Format("Requesting image file '{0}'", ImageURL), DebugMode.Download, DebugIndent.None)

                                    ' The URL goes through the API's request builder before
                                    ' downloading. Any download failure lands in the outer Catch
                                    ' and skips the image silently.
                                    WebClient.DownloadFile(OneMusicApi.Api.GetImageRequestUri(ImageURL), DownloadedFilePath)
                                    Try
                                    Dim OK As Boolean = True
                                    ' Only an extensionless URL needs this check. The server's
                                    ' Content-Type must equal the MIME type implied by the temp
                                    ' file's extension, for example "image/jpeg" for a .jpg file,
                                    ' or the image is not imported.
                                    If ImageExtensionOverride Then
                                        Try
                                            Dim ResponseImageType As String = WebClient.ResponseHeaders("Content-Type")
                                            If MimeMapping.GetMimeMapping(DownloadedFilePath).Equals(ResponseImageType, StringComparison.CurrentCultureIgnoreCase) Then
                                                OK = True
                                            Else
                                                OK = False
                                            End If
                                        Catch ex As Exception
                                            OK = False
                                        End Try
                                    End If
                                    ' Returning here still runs the Finally block, so the temp
                                    ' file is deleted on cancellation too.
                                    If Me.Parent.Worker.CancelToken.IsCancellationRequested Then
                                        Return False
                                    End If

                                    ' Without the full database the image is downloaded and then
                                    ' discarded.
                                    If Me.Parent.Worker.Engine._MyriadDatabaseFull IsNot Nothing Then
                                        If OK Then
                                            ' A returned image is appended to the item and
                                            ' selection index 0 is set; NeedsImageRefresh then
                                            ' asks for a last-updated stamp at the end.
                                            Dim NewImageLocation As Global.GaldeLio.MyriadMediaEngineCore6.MediaImage = Me.Parent.Worker.Engine._MyriadDatabaseFull.Media.ImportImageForMediaItem(Me.Parent.Item.MediaId, DownloadedFilePath, 0, True)
                                            If NewImageLocation IsNot Nothing Then
                                                Me.Parent.Item.ImageLocations.Add(NewImageLocation)
                                                Me.Parent.Item.SelectedImageLocationIndex = 0
                                                NeedsImageRefresh = True
                                            End If
                                        End If
                                    End If
                                    Finally
                                    'Delete file
                                    Try
                                        ' Runs whether the import succeeded, failed or was
                                        ' cancelled.
                                        GeneralEx.DFSDelete(DownloadedFilePath)
                                    Catch ex As Exception
                                        'Do nothing - no big deal
                                    End Try
                                    End Try
                                Catch ex As Exception
                                End Try
                            End Using
                        End If
                    End If
                End If

                '------------------------------------'
                '          MEDIA ITEM DETAILS        '
                '------------------------------------'
                If Me.GetDetails Then
                    'Get release year
                    Dim Release As ReleaseResult = (From r In RecordsList Where r.YearAsDate > Nothing Order By r.YearAsDate Select r).FirstOrDefault
                    ' The query keeps only releases with a non-default date and picks the earliest
                    ' one, so for releases from 1998 and 2003 the year becomes 1998.
                    If Release IsNot Nothing Then
                        ' The year goes onto the worker's current item first; the write field is
                        ' then filled from the parent item's Year.
                        Me.Parent.Worker.CurrentItem.Year = CShort(Release.YearAsDate.Year)
                        WriteItemFields.HasFirstReleaseYear = True
                        WriteItemFields.FirstReleaseYear = Me.Parent.Item.Year
                    End If
                End If

                '------------------------------------'
                '               COPYRIGHTS           '
                '------------------------------------'
                If Me.GetCopyrights Then
                    Try
                        'Use LINQ to sort the releases by the year and then get the ISRC based on the earliest one found that has the highest track rank in that year.
                        Dim TrackRankList = (From r In RecordsList Where r.TracksWithIsrc IsNot Nothing Select ReleaseYear = If(r.YearAsDate > Nothing, r.YearAsDate, Date.MaxValue), r.TracksWithIsrc).ToList
                        ' Undated releases were given Date.MaxValue, so they sort after every
                        ' dated release and are only used when no dated release has an ISRC.
                        If TrackRankList IsNot Nothing AndAlso (TrackRankList.Count > 0) Then
                            'Loop processes each set of tracks sorted by increasing date and takes the first ISRC found with highest search relevance. Can be improved but generally this will work.
                            For Each TrackList In (From tl In TrackRankList Order By tl.ReleaseYear)
                                Dim Tracks As List(Of Track) = TrackList.TracksWithIsrc
                                ' Only tracks whose title exactly equals the cleaned search string
                                ' match.
                                Dim SubTracks = From t In Tracks Where t.Title = SearchString
                                If Not SubTracks.Any Then
                                    ' If no title matches, a release with a single track is
                                    ' assumed to hold the wanted track.
                                    If Tracks.Count = 1 Then
                                        SubTracks = Tracks
                                    End If
                                End If
                                For Each Track As Track In SubTracks
                                    If Track IsNot Nothing Then
                                        ' Takes the first non-empty ISRC of the track.
                                        Dim ISRCString As String = Track.ISRC.FirstOrDefault(Function(i) i > "")
                                        If ISRCString > "" Then
                                            WriteItemFields.HasISRC = True
                                            WriteItemFields.ISRC = ISRCString
                                            ' Leaves both loops at the first ISRC found, so the
                                            ' earliest release wins.
                                            GoTo Get_MB_ID
                                        End If
                                    End If
                                Next
                            Next
                        End If
                    Catch ex As Exception
                        ' Errors while parsing ISRCs are reported, and the MusicBrainz step still
                        ' runs.
                        BRDebug.ReportError("parsing ISRC for SmartInfo", ex, True, True)
                    End Try
                End If
Get_MB_ID:
                '-------------------------------------------'
                '               MUSIC BRAINZ ID             '
                '-------------------------------------------'
                If Me.GetMusicBrainzId Then
                    ' Uses the first release that carries MusicBrainz tracks, regardless of year.
                    Dim Release As ReleaseResult = (From r In RecordsList Where r.TracksWithMusicBrainz IsNot Nothing Select r).FirstOrDefault
                    If Release IsNot Nothing Then
                        Dim Tracks As List(Of Track) = Release.TracksWithMusicBrainz
                        If Tracks IsNot Nothing Then
                            ' Takes the first MusicBrainz ID of that release's first track; an
                            ' empty result leaves the write field unset.
                            Me.Parent.Item.MusicBrainzId = Tracks.FirstOrDefault.MusicBrainzIds.FirstOrDefault
                            If Me.Parent.Item.MusicBrainzId > "" Then
                                WriteItemFields.HasMusicBrainzId = True
                                WriteItemFields.MusicBrainzId = Me.Parent.Item.MusicBrainzId
                            End If
                        End If
                    End If
                End If
            End If

            ' Checked again so that a cancelled run writes nothing to the database.
            If Me.Parent.Worker.CancelToken.IsCancellationRequested Then
                Return False
            End If

            'Write any data to the database
            If Me.Parent.Worker.Engine._MyriadDatabaseFull IsNot Nothing Then
                If Me.Parent.Worker.Engine._Settings.AutoUpdateDatabase And WriteItemFields.HasCopyrightChanges Or WriteItemFields.HasItemChanges Then
                    If Await Me.Parent.Worker.Engine._MyriadDatabaseFull.Media.WriteItemMultipleFieldsAsync(Me.Parent.Item.MediaId, WriteItemFields, True) Then
                        ' A successful write of item changes cancels the separate last-updated
                        ' stamp below.
                        If WriteItemFields.HasItemChanges Then NeedsImageRefresh = False
                    End If
                End If
                ' Reached when an image was imported but no item fields were written, or the write
                ' failed; the item is then stamped with the current UTC time.
                If NeedsImageRefresh Then
                    Await Me.Parent.Worker.Engine._MyriadDatabaseFull.Media.WriteItemLastUpdatedAsync(Me.Parent.Item.MediaId, Date.UtcNow, True)
                End If
            End If
            ' True means releases were found and processed, even when no field or image was
            ' actually stored.
            Return True
        End Function
    End Class

End Class
End Namespace
