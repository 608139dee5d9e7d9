' Reads and writes advert data: advert lines (rows of the AdvertLines table keyed by MediaId and
' StationId, with their settings stored as JSON), advertisers drawn from the artists linked to
' advert media, and the rejected items of a tested break. A Storage instance holds a
' MyriadDatabase that most methods use to open their own connections, while
' CopyAdvertLinesToStationsAsync takes its database as an argument. Reads build Advert objects
' from a media search or a single media read, then call ReadAllAdvertLinesAsync once per media
' item. ReadAdvertsDisplayAsync adds station id mapping, date filtering and scheduling status on
' top of that. WriteAdvertLinesAsync brings a media item's stored lines into line with a given
' list inside one transaction scope: it deletes dropped rows, updates kept ones and inserts new
' ones.
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.Media
Imports GaldeLio.MyriadDatabaseCore6.Schedule
Imports GaldeLio.MyriadMediaEngineCore6
Imports Newtonsoft.Json
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Text
Imports System.Transactions

Namespace Adverts


    ''' <summary>
    ''' The only property that raises change notification is MyriadDatabase. Methods that query
    ''' directly open and dispose their own connection, except WriteBreakTestedRejectedItems, which
    ''' works on the caller's connection and transaction.
    ''' </summary>
    Public Class Storage
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Protected Friend, so derived classes and other code in the assembly can raise the event
        ''' for any property name, not only MyriadDatabase.
        ''' </summary>
        Protected Friend Sub NotifyPropertyChanged(propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub

        ''' <summary>
        ''' Leaves MyriadDatabase as Nothing. It must be set through the property before any method
        ''' that uses _MyriadDatabase is called.
        ''' </summary>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' Assigns through the property rather than the field, so the setter's change check and
        ''' event run here too, although no handler can be attached yet.
        ''' </summary>
        Public Sub New(database As MyriadDatabase)
            Me.MyriadDatabase = database
        End Sub

        Private _MyriadDatabase As MyriadDatabase
        Public Property MyriadDatabase As MyriadDatabase
            Get
                Return Me._MyriadDatabase
            End Get
            Set(value As MyriadDatabase)
                ' When the field is still Nothing the value is always stored and the event always
                ' raised, even if the value is also Nothing. After that, Equals decides, so
                ' assigning the same instance again raises nothing.
                If Me._MyriadDatabase Is Nothing OrElse Not Me._MyriadDatabase.Equals(value) Then
                    Me._MyriadDatabase = value
                    NotifyPropertyChanged(NameOf(MyriadDatabase))
                End If
            End Set
        End Property

        ''' <summary>
        ''' Stamps every rejected item of the break with the break's reference date and the log
        ''' sequence base derived from it. It then passes the whole list to
        ''' MyriadDatabase.WriteRejectedItems on the caller's connection and transaction, so the
        ''' write commits or rolls back together with the caller's work. The checks run in a fixed
        ''' order: a missing item fails, an empty or absent list succeeds with nothing written, and
        ''' only then is the connection required. An empty break therefore succeeds even without a
        ''' connection.
        ''' </summary>
        Friend Function WriteBreakTestedRejectedItems(item As AdvertSchedulerBreak, connection As SqlConnection, transaction As SqlTransaction) As BooleanResult
            ___BRDebug.EnterMethod2(DebugMode.Methods, "", "WriteBreakTestedRejectedItems", "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\Adverts\Storage.vb", 802)
            If item Is Nothing Then
                ___BRDebug.ExitMethod2(DebugMode.Methods, "No LogItem Supplied", "WriteBreakTestedRejectedItems", "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\Adverts\Storage.vb", 805)
                Return New BooleanResult(False, My.Resources.DatabaseResources.NoLogitemSuppliedText)
            End If

            If item.RejectedItems Is Nothing OrElse item.RejectedItems.Count = 0 Then
                ___BRDebug.ExitMethod2(DebugMode.Methods, "Completed - item has no RejectedItems", "WriteBreakTestedRejectedItems", "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\Adverts\Storage.vb", 809)
                Return New BooleanResult(True)
            End If

            If connection Is Nothing Then
                ___BRDebug.ExitMethod2(DebugMode.Methods, "No connection supplied", "WriteBreakTestedRejectedItems", "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\Adverts\Storage.vb", 814)
                Return New BooleanResult(False, My.Resources.GeneralResources.NoConnectionSuppliedText)
            End If


            ' The items are changed in place, so the caller's break object keeps the new dates and
            ' sequence bases after the call, whatever the write result.
            With item
                For Each theItem In .RejectedItems
                    theItem.ReferenceDateUtc = item.BreakReferenceDateUtc
                    ' The sequence base is computed from the date assigned on the line above, so
                    ' these two assignments must stay in this order.
                    theItem.LogSequenceBase = LogItemSequence.GetSequenceBaseFromUtcDateTime(theItem.ReferenceDateUtc)
                Next
            End With

            ' The result of WriteRejectedItems is returned unchanged. The connection and
            ' transaction belong to the caller and are neither opened, committed nor disposed
            ' here.
            Dim addRejectedResult As BooleanResult = MyriadDatabase.WriteRejectedItems(item.RejectedItems, connection, transaction)
            ___BRDebug.ExitMethod2(DebugMode.Methods, "", "WriteBreakTestedRejectedItems", "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\Adverts\Storage.vb", 830)
            Return addRejectedResult
        End Function

        ''' <summary>
        ''' Reads every advert line of the source station into memory, then inserts one copy of each
        ''' line for every destination station, with only StationId changed. Missing inputs return
        ''' False before any database work. After that, True is returned even when the source
        ''' station has no lines. Exceptions from the connection, reader or inserts are not caught
        ''' here and reach the caller.
        ''' </summary>
        Public Async Function CopyAdvertLinesToStationsAsync(database As MyriadDatabase, sourceStation As StationInfo, destStations As List(Of StationInfo), multiProgress As ProgressClass, silentMode As Boolean) As Task(Of Boolean)
            ___BRDebug.EnterMethod2(DebugMode.Functions, "", "CopyAdvertLinesToStationsAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\Adverts\Storage.vb", 53)


            If database Is Nothing Then
                ___BRDebug.ExitMethod2(DebugMode.Functions, "No DB object", "CopyAdvertLinesToStationsAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\Adverts\Storage.vb", 56)
                Return False
            End If

            If sourceStation Is Nothing Then
                ___BRDebug.ExitMethod2(DebugMode.Functions, "No source Station", "CopyAdvertLinesToStationsAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\Adverts\Storage.vb", 61)
                Return False
            End If

            If Not HasItems(destStations) Then
                ___BRDebug.ExitMethod2(DebugMode.Functions, "No dest Stations", "CopyAdvertLinesToStationsAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\Adverts\Storage.vb", 65)
                Return False
            End If

            If multiProgress IsNot Nothing Then
                multiProgress.CurrentActionCaption = String.Format(My.Resources.DatabaseResources.ReadingAdvertsFromValueText, sourceStation.StationName)
            End If

            ' All source rows are read, and the reader disposed, before any INSERT runs on the
            ' same connection. Without multiple active result sets, an open data reader blocks
            ' other commands on its connection.
            Dim SourceAdvertLines As New List(Of AdvertLine)
            Using newConnection As SqlConnection = Await database.GetNewDbConnectionAsync(False)
                Using selectComm As New SqlCommand("SELECT * FROM [AdvertLines] WHERE [StationId] = @StationId", newConnection)
                    selectComm.Parameters.AddWithValue("@StationId", sourceStation.StationId)
                    Using rdr As SqlDataReader = Await DatabaseMethods.ExecuteReaderRetryAsync(selectComm, 5, 250)
                        While Await rdr.ReadAsync
                            Dim newAdvertLine As AdvertLine
                            ' Only Settings and PositionInBreak go through SafeItem with defaults.
                            ' The other columns are assigned straight from the reader, so they
                            ' must hold non-null values for the row to load. IgnoreAndPopulate
                            ' fills settings members that are missing from the stored JSON with
                            ' their default values.
                            newAdvertLine = New AdvertLine With
                                        {.AllowAdvertCollisions = rdr("AllowAdvertCollisions"),
                                         .AllowContactCollisions = rdr("AllowContactCollisions"),
                                         .EndDateUtc = rdr("EndDateUtc"),
                                         .StartDateUtc = rdr("StartDateUtc"),
                                         .MediaId = rdr("MediaId"),
                                         .Settings = JsonConvert.DeserializeObject(Of AdvertLineSettings)(DatabaseMethods.SafeItem(rdr, "Settings", ""), New JsonSerializerSettings With {.DefaultValueHandling = DefaultValueHandling.IgnoreAndPopulate}),
                                         .TailMediaId = rdr("TailMediaId"),
                                         .PositionInBreak = DatabaseMethods.SafeItem(Of AdvertLine.PositionInBreakEnum)(rdr, "PositionInBreak", AdvertLine.PositionInBreakEnum.Automatic)}
                            SourceAdvertLines.Add(newAdvertLine)
                        End While
                    End Using
                End Using
                ' A source station with no lines skips the copy loop entirely, and the method
                ' still reports True.
                If HasItems(SourceAdvertLines) Then
                    For Each stationItem In destStations
                        For AdvertLineCount = 0 To SourceAdvertLines.Count - 1
                            ' The same in-memory line objects are reused for every destination.
                            ' StationId is overwritten on each pass, so after the loops they carry
                            ' the last destination's id.
                            With SourceAdvertLines(AdvertLineCount)
                                .StationId = stationItem.StationId
                                ' Reference is not in the column list, so each copy gets a new
                                ' Reference from the database, and the source rows are left
                                ' untouched.
                                Using sqlComm As New SqlCommand("INSERT INTO [AdvertLines] (MediaId,StationId,StartDateUtc,EndDateUtc,Settings,AllowContactCollisions,AllowAdvertCollisions,PositionInBreak, TailMediaId) 
                                                    VALUES (@MediaId,@StationId,@StartDateUtc,@EndDateUtc,@Settings,@AllowContactCollisions,@AllowAdvertCollisions,@PositionInBreak,@TailMediaId)", newConnection)
                                    sqlComm.Parameters.AddWithValue("@MediaId", .MediaId)
                                    sqlComm.Parameters.AddWithValue("@StationId", .StationId)
                                    sqlComm.Parameters.AddWithValue("@StartDateUtc", .StartDateUtc)
                                    sqlComm.Parameters.AddWithValue("@EndDateUtc", .EndDateUtc)
                                    ' Settings is serialized again from the deserialized object
                                    ' instead of copying the stored text, so the copy holds the
                                    ' JSON form that AdvertLineSettings produces.
                                    sqlComm.Parameters.AddWithValue("@Settings", JsonConvert.SerializeObject(.Settings))
                                    sqlComm.Parameters.AddWithValue("@AllowContactCollisions", .AllowContactCollisions)
                                    sqlComm.Parameters.AddWithValue("@AllowAdvertCollisions", .AllowAdvertCollisions)
                                    ' The enum is written as its integer value with no special
                                    ' handling of Automatic, unlike WriteAdvertLinesAsync, which
                                    ' writes Automatic as 0.
                                    sqlComm.Parameters.AddWithValue("@PositionInBreak", CInt(.PositionInBreak))
                                    sqlComm.Parameters.AddWithValue("@TailMediaId", .TailMediaId)
                                    Await DatabaseMethods.ExecuteNonQueryRetryAsync(sqlComm, 5, 250)

                                    If multiProgress IsNot Nothing Then
                                        multiProgress.CurrentActionCaption = String.Format(My.Resources.DatabaseResources.CopyingAdvertsFromValueText, sourceStation.StationName)
                                        ' Progress runs per station and restarts for each
                                        ' destination. With 4 source lines it reads 25, 50, 75 and
                                        ' 100, then 25 again for the next station.
                                        multiProgress.CurrentActionProgress = 100 * ((AdvertLineCount + 1) / SourceAdvertLines.Count)
                                    End If
                                End Using
                            End With
                        Next
                    Next
                End If
            End Using
            ___BRDebug.ExitMethod2(DebugMode.Functions, "", "CopyAdvertLinesToStationsAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\Adverts\Storage.vb", 132)
            Return True
        End Function
        ''' <summary>
        ''' Returns the distinct advertisers, meaning artists linked to advert media, ordered by
        ''' name. The three nested Try blocks separate opening the connection, building the command
        ''' and reading rows, so the reported error names the stage that failed. Each failure
        ''' returns an error result carrying the exception. A Nothing connection returns an error
        ''' result without one, and success returns the list, which may be empty.
        ''' </summary>
        Public Async Function ReadAllAdvertisersAsync() As Task(Of ObjectResult(Of List(Of Advertiser)))
            Dim advertisers As List(Of Advertiser) = Nothing


            Try
                Using dbConnection As SqlConnection = Await _MyriadDatabase.GetNewDbConnectionAsync(False)
                    If dbConnection Is Nothing Then
                        Return New ObjectResult(Of List(Of Advertiser))(My.Resources.DatabaseResources.NoConnectionToDatabaseText, Nothing)
                    End If

                    Try
                        ' The INNER JOIN on MediaArtists.ArtistId drops rows the LEFT JOIN would
                        ' keep with no artist, so advert media with no linked artist produce no
                        ' advertiser. DISTINCT on name and id lists an artist with several adverts
                        ' only once.
                        Dim sqlComm As New StringBuilder("SELECT DISTINCT [ArtistName], [Artists].[ArtistId] FROM [Media] 
LEFT JOIN [MediaArtists] ON [Media].[MediaId] = [MediaArtists].[MediaId] 
INNER JOIN [Artists] ON [MediaArtists].[ArtistId] = [Artists].[ArtistId] 
WHERE [Media].[ItemType] = @ItemType")

                        sqlComm.Append(" ORDER BY ArtistName")

                        Using sqlCommand As New SqlCommand(sqlComm.ToString, dbConnection)

                            sqlCommand.Parameters.AddWithValue("@ItemType", MyriadItemTypes.Advert)

                            Try

                                advertisers = New List(Of Advertiser)
                                Using theReader As SqlDataReader = Await sqlCommand.ExecuteReaderAsync

                                    While Await theReader.ReadAsync
                                        Dim newItem As New Advertiser
                                        With newItem.AdvertiserInfo
                                            .ArtistName = DatabaseMethods.SafeItem(theReader, "ArtistName", "")
                                            ' SafeItem supplies an empty name or id 0 when the
                                            ' column is null, so every row read yields an
                                            ' Advertiser.
                                            .ArtistId = DatabaseMethods.SafeItem(theReader, "ArtistId", 0)

                                        End With
                                        advertisers.Add(newItem)
                                    End While
                                End Using

                            Catch ex As Exception
                                Dim errStr As String = ReportError("reading the Advertisers from the database", ex, True)
                                Return New ObjectResult(Of List(Of Advertiser))(errStr, ex)
                            End Try
                        End Using
                    Catch ex As Exception
                        Dim errStr As String = ReportError("creating a SQL Command to read the Advertisers from the database", ex, True)

                        Return New ObjectResult(Of List(Of Advertiser))(errStr, ex)
                    End Try
                End Using
            Catch ex As Exception
                Dim errStr As String = ReportError("opening a connection to the database to read the Advertisers", ex, True, False)
                Return New ObjectResult(Of List(Of Advertiser))(errStr, ex)
            End Try

            Return New ObjectResult(Of List(Of Advertiser))(advertisers)
        End Function

        ''' <summary>
        ''' Builds one Advert. Its lines are always read for the given station, or for all stations
        ''' when stationId is Nothing. The media item is read only when asked for. Advertiser is set
        ''' only when a media item with a non-Nothing Artists list was read, and it takes the first
        ''' artist. With readMediaItem False, Advertiser stays unset. Lines is Nothing if the lines
        ''' read failed.
        ''' </summary>
        Public Async Function ReadAdvertAsync(mediaId As Integer, stationId As Integer?, readMediaItem As Boolean, silentMode As Boolean) As Task(Of Advert)
            Dim newAdvert As New Advert
            If readMediaItem Then
                newAdvert.MediaItem = _MyriadDatabase.Media.ReadItem(mediaId, stationId, MediaItemAdditionalInfoEnum.All, False, silentMode)
            End If
            newAdvert.MediaId = mediaId
            With newAdvert
                .Lines = Await ReadAllAdvertLinesAsync(mediaId, stationId, silentMode)
            End With

            If newAdvert.MediaItem?.Artists IsNot Nothing Then
                ' FirstOrDefault on an empty Artists list gives Nothing, so in that case the
                ' Advertiser is created with no AdvertiserInfo.
                newAdvert.Advertiser = New Advertiser With {.AdvertiserInfo = newAdvert.MediaItem.Artists.FirstOrDefault}
            End If

            Return newAdvert
        End Function

        ''' <summary>
        ''' Searches advert media matching the optional range, advertiser, title and category
        ''' filters, then reads each hit's lines and wraps it as an Advert. The list is sorted by
        ''' its first line's start date, then by MediaId.
        ''' </summary>
        Public Async Function ReadAdvertsAsync(params As ReadAdvertsParams, silentMode As Boolean) As Task(Of List(Of Advert))
            ' Lines are read for the advert-lines station when one is given, otherwise for the
            ' attributes station. The search itself uses the advert-lines station id, which may be
            ' Nothing.
            Dim TheStationId As Integer?
            If params.AdvertLinesStationId IsNot Nothing Then
                TheStationId = params.AdvertLinesStationId
            Else
                TheStationId = params.AttributesStationId
            End If
            Dim sParams As New SearchMediaParams With {.SilentMode = silentMode, .StationId = params.AdvertLinesStationId}
            sParams.AttributesStationId = params.AttributesStationId
            sParams.UseItemType = True
            sParams.ItemType = MediaItemTypes.Advert
            sParams.ForceItemTypes = {MediaItemTypes.Advert}.ToList
            sParams.BypassDateHourRestrictions = True
            sParams.AdditionalInfo = params.AdditionalInfo
            sParams.SearchItemTypeAdverts = True
            sParams.SearchItemTypeLinks = False
            sParams.SearchItemTypeOthers = False
            sParams.SearchItemTypeSongs = False
            If params.UseMediaRange Then
                ' Both ends of the media range are passed through ToRange with bounds 1 and
                ' MaxMediaId before they override the search range.
                sParams.OverrideFirstMediaId = ToRange(params.StartMediaId, 1, _MyriadDatabase.MaxMediaId)
                sParams.OverrideLastMediaId = ToRange(params.EndMediaId, 1, _MyriadDatabase.MaxMediaId)

            End If
            ' A plain comparison with "" lets a whitespace-only advertiser name through, while the
            ' title check below rejects whitespace-only titles.
            If params.UseAdvertiserName AndAlso params.AdvertiserName > "" Then
                sParams.ArtistName = params.AdvertiserName
                sParams.AdvancedMode = True
                sParams.SearchArtistName = True
            End If
            If params.UseTitle AndAlso Not String.IsNullOrWhiteSpace(params.Title) Then
                sParams.ItemTitle = params.Title
                sParams.AdvancedMode = True
                sParams.SearchItemTitle = True
            End If
            If params.UseCategory Then
                sParams.UseCategory = True
                sParams.Category = params.CategoryNumber
            End If
            Dim result As IMedia.SearchMediaResults = Await _MyriadDatabase.Media.SearchMediaAsync(sParams)
            Dim advertList As New List(Of Advert)

            For Each theMediaItem In result.Items
                ' The category is checked again against the item's first Category attribute for
                ' the attributes station, and items whose attribute does not match the requested
                ' category are skipped.
                Dim category As Integer = theMediaItem.GetFirstAttribute(params.AttributesStationId, AttributeTypeInfo.AttributesTypeEnum.Category)
                If sParams.UseCategory AndAlso category <> sParams.Category Then
                    Continue For
                End If


                ' One lines query runs per advert, each on its own connection, one after another.
                ' Large result sets therefore cost one round trip per item.
                Dim advertLines As List(Of AdvertLine) = Await ReadAllAdvertLinesAsync(theMediaItem.MediaId, TheStationId, silentMode)
                Dim nextAdvert As New Advert With {.MediaId = theMediaItem.MediaId, .MediaItem = theMediaItem, .Lines = advertLines}
                Dim advertiser As ArtistInfo = theMediaItem.Artists.FirstOrDefault
                If advertiser IsNot Nothing Then
                    ' The advertiser gets a new ArtistInfo holding only the artist's id and name,
                    ' not the media item's own artist object.
                    nextAdvert.Advertiser = New Advertiser With {.AdvertiserInfo = New ArtistInfo(advertiser.ArtistId, advertiser.ArtistName)}
                End If

                advertList.Add(nextAdvert)
            Next
            If advertList.Count = 0 Then
                Return advertList
            End If
            ' Lines arrive ordered by StartDateUtc, so the first line is the earliest. Adverts
            ' whose Lines is Nothing or empty give a Nothing key, which the default nullable
            ' comparer sorts before any date. Adverts with equal keys fall back to MediaId order.
            Return advertList.OrderBy(Function(ad) ad.Lines?.FirstOrDefault?.StartDateUtc).ThenBy(Function(ad) ad.MediaId).ToList

        End Function

        ''' <summary>
        ''' Returns the advert lines for one media item, ordered by start date, or Nothing when
        ''' there is no connection or when opening, building or reading fails. Any error is reported
        ''' before Nothing is returned. A successful read with no rows returns an empty list, not
        ''' Nothing.
        ''' </summary>
        Public Async Function ReadAllAdvertLinesAsync(mediaId As Integer, stationId As Integer?, silentMode As Boolean) As Task(Of List(Of AdvertLine))


            Try
                Using theConnection As SqlConnection = Await _MyriadDatabase.GetNewDbConnectionAsync(False)
                    If theConnection Is Nothing Then
                        Return Nothing
                    End If

                    Try
                        Dim advertLines As New List(Of AdvertLine)
                        Dim myCommTxt As New StringBuilder("SELECT * FROM [AdvertLines] WHERE [MediaId]=@mediaId ")
                        Using comm As New SqlCommand
                            With comm

                                .Connection = theConnection

                                .Parameters.AddWithValue("@mediaId", mediaId)
                                If stationId IsNot Nothing Then
                                    ' The passed station id is mapped through
                                    ' GetStationAdvertLinesId, and the filter uses the mapped id
                                    ' rather than the one given.
                                    Dim stationAdvertLinesId As Integer = _MyriadDatabase.GetStationAdvertLinesId(stationId)
                                    myCommTxt.Append(" AND StationId=@stationId")
                                    .Parameters.AddWithValue("@stationId", stationAdvertLinesId)
                                End If
                                myCommTxt.Append(" ORDER BY StartDateUtc")
                                .CommandText = myCommTxt.ToString
                                Try
                                    Using theReader As SqlDataReader = Await .ExecuteReaderAsync
                                        While Await theReader.ReadAsync
                                            Dim theSettings As AdvertLineSettings = JsonConvert.DeserializeObject(Of AdvertLineSettings)(DatabaseMethods.SafeItem(theReader, "Settings", ""), New JsonSerializerSettings With {.DefaultValueHandling = DefaultValueHandling.IgnoreAndPopulate})

                                            ' Reference, MediaId and StationId fall back to 0 when
                                            ' null. A Reference of 0 is what WriteAdvertLinesAsync
                                            ' treats as a new line to insert.
                                            Dim newItem As New AdvertLine With {.Reference = DatabaseMethods.SafeItem(Of Integer)(theReader, "Reference", 0),
                                        .MediaId = DatabaseMethods.SafeItem(Of Integer)(theReader, "MediaId", 0),
                                        .StationId = DatabaseMethods.SafeItem(Of Integer)(theReader, "StationId", 0)}
                                            Dim startUtc = DatabaseMethods.SafeItem(Of DateTime)(theReader, "StartDateUtc", Date.MinValue)
                                            ' Date.MinValue stands for a null column. In that case
                                            ' the date property is not assigned and keeps the
                                            ' AdvertLine default.
                                            If startUtc > Date.MinValue Then
                                                newItem.StartDateUtc = startUtc
                                            End If
                                            Dim endDateUtc = DatabaseMethods.SafeItem(Of DateTime)(theReader, "EndDateUtc", Date.MinValue)
                                            If endDateUtc > Date.MinValue Then
                                                newItem.EndDateUtc = endDateUtc
                                            End If
                                            newItem.Settings = theSettings
                                            ' Settings loaded from stored JSON are passed through
                                            ' CheckDaysAllExist before use.
                                            newItem.Settings.WeekAssignment.CheckDaysAllExist
                                            newItem.PositionInBreak = DatabaseMethods.SafeItem(Of AdvertLine.PositionInBreakEnum)(theReader, "PositionInBreak", AdvertLine.PositionInBreakEnum.Automatic)
                                            newItem.TailMediaId = DatabaseMethods.SafeItem(Of Integer)(theReader, "TailMediaId", 0)
                                            ' The tail flag is not stored. It is derived from
                                            ' TailMediaId, which WriteAdvertLinesAsync writes as 0
                                            ' when the flag is off. For example, a row with
                                            ' TailMediaId 57 and PositionInBreak Automatic loads
                                            ' as UseTailMediaItem True and FirstInBreak.
                                            newItem.UseTailMediaItem = newItem.TailMediaId > 0
                                            If newItem.UseTailMediaItem And newItem.PositionInBreak = AdvertLine.PositionInBreakEnum.Automatic Then
                                                newItem.PositionInBreak = AdvertLine.PositionInBreakEnum.FirstInBreak
                                            End If
                                            newItem.AllowAdvertCollisions = DatabaseMethods.SafeItem(Of Boolean)(theReader, "AllowAdvertCollisions", False)
                                            newItem.AllowContactCollisions = DatabaseMethods.SafeItem(Of Boolean)(theReader, "AllowContactCollisions", False)
                                            advertLines.Add(newItem)
                                        End While
                                    End Using
                                Catch ex As Exception
                                    ' A failure while reading is reported but not rethrown, and
                                    ' Nothing is returned, as when no connection can be had or the
                                    ' command cannot be built.
                                    ReportError(My.Resources.DatabaseResources.ReadingAdvertiserFromDatabaseErrorText, ex, silentMode)
                                    Return Nothing
                                End Try
                            End With
                            Return advertLines
                        End Using
                    Catch ex As Exception
                        ReportError(My.Resources.DatabaseResources.CreatingSqlCommandToReadAdvertiserFromDatabaseText, ex, silentMode)
                        Return Nothing
                    End Try
                End Using
            Catch ex As Exception
                ' Unlike the inner handlers, this one does not return, so control falls through to
                ' the final Return Nothing.
                ReportError(My.Resources.DatabaseResources.OpeningConnectionToDatabaseToReadAdvertiserText, ex, silentMode, False)
            End Try

            Return Nothing
        End Function

        ''' <summary>
        ''' Turns the adverts of one station into view models for display. It keeps only those that
        ''' pass the date selection and sets a scheduling status on each model. Only the first line,
        ''' which is the earliest starting, is tested against dates. The station is mapped to its
        ''' attributes and advert-lines ids, which are written into the caller's params object
        ''' before the search.
        ''' </summary>
        Public Async Function ReadAdvertsDisplayAsync(stationId As Integer, params As ReadAdvertsParams, progress As ProgressClass, silentMode As Boolean) As Task(Of List(Of AdvertViewModel))
            params.AttributesStationId = MyriadDatabase.GetStationAttributesId(stationId)
            params.AdvertLinesStationId = MyriadDatabase.GetStationAdvertLinesId(stationId)

            Dim adverts As List(Of Advert) = Await ReadAdvertsAsync(params, silentMode)
            Dim results As New List(Of AdvertViewModel)
            If adverts IsNot Nothing Then
                For counter = 0 To adverts.Count - 1
                    Dim newAdvert As Advert = adverts(counter)
                    ' Adverts with no lines, or with Lines as Nothing, pass only in the Inactive
                    ' and All modes. Every other mode requires at least one line.
                    If (params.DateSearchType = AdvertLogDateTimeSelectionEnum.Inactive OrElse params.DateSearchType = AdvertLogDateTimeSelectionEnum.All) OrElse newAdvert.Lines?.Count > 0 Then

                        Dim newAdvertModel As New AdvertViewModel(newAdvert)
                        SetMediaItemViewModelFromDatabase(newAdvertModel, _MyriadDatabase, stationId, params.AttributesStationId)

                        ' Inside this Try, Continue For drops the advert. Exit Try jumps straight
                        ' to adding the model with whatever status is set at that point. Falling
                        ' out of the Select goes on to the category and requested-plays checks.
                        ' Any exception is swallowed, and the model is still added with its status
                        ' unchanged.
                        Try
                            Select Case params.DateSearchType
                                ' Inactive keeps only adverts with no lines, marked
                                ' SchedulingNoAdvertLines. Any advert that has lines is dropped.
                                Case AdvertLogDateTimeSelectionEnum.Inactive
                                    If newAdvert.Lines.Count = 0 Then
                                        newAdvertModel.SchedulingStatus = SchedulableStatusEnum.SchedulingNoAdvertLines
                                        Exit Try
                                    End If
                                    Continue For
                                Case AdvertLogDateTimeSelectionEnum.Old
                                    ' Old keeps adverts whose first line ends at or before local
                                    ' midnight today, converted to UTC. On a UTC+0 machine on 15
                                    ' March, a line ending 14 March 18:00 is kept and one ending
                                    ' 16 March is dropped.
                                    If newAdvert.Lines.First.EndDateUtc > Now.Date.ToUniversalTime Then Continue For
                                Case AdvertLogDateTimeSelectionEnum.Today
                                    ' Today keeps adverts whose first line overlaps today: it ends
                                    ' at or after midnight and starts before 23:59:59 local time,
                                    ' both converted to UTC.
                                    If Not (newAdvert.Lines.First.EndDateUtc >= Now.Date.ToUniversalTime AndAlso newAdvert.Lines.First.StartDateUtc < Now.Date.AddDays(1).AddSeconds(-1).ToUniversalTime) Then Continue For

                                Case AdvertLogDateTimeSelectionEnum.Future
                                    ' Future keeps adverts starting after the end of today and
                                    ' leaves through Exit Try, so the category and requested-plays
                                    ' checks do not run for them.
                                    If newAdvert.Lines.First.StartDateUtc > Now.Date.AddDays(1).AddSeconds(-1).ToUniversalTime Then
                                        Exit Try
                                    Else
                                        Continue For
                                    End If
                                ' All keeps every advert. A missing line is marked
                                ' SchedulingNoAdvertLines and a first line that does not overlap
                                ' today is marked NotValidForToday. Here the day's end is the next
                                ' midnight, not 23:59:59 as in Today, and only adverts valid today
                                ' reach the further checks.
                                Case AdvertLogDateTimeSelectionEnum.All
                                    If newAdvert.Lines.Count = 0 Then
                                        newAdvertModel.SchedulingStatus = SchedulableStatusEnum.SchedulingNoAdvertLines
                                        Exit Try
                                    End If
                                    If Not (newAdvert.Lines.First.EndDateUtc >= Now.Date.ToUniversalTime AndAlso newAdvert.Lines.First.StartDateUtc < Now.Date.AddDays(1).ToUniversalTime) Then
                                        newAdvertModel.SchedulingStatus = SchedulableStatusEnum.NotValidForToday
                                        Exit Try
                                    End If
                                Case AdvertLogDateTimeSelectionEnum.Custom
                                    ' Custom keeps adverts whose first line overlaps the range
                                    ' from params.StartDateUtc to params.EndDateUtc, touching ends
                                    ' included.
                                    If newAdvert.Lines.First.EndDateUtc < params.StartDateUtc OrElse newAdvert.Lines.First.StartDateUtc > params.EndDateUtc Then Continue For

                            End Select
                            ' A missing category attribute marks the advert InHeldCategory and
                            ' skips the requested-plays check.
                            If Not newAdvertModel.HasCategoryAttribute Then
                                newAdvertModel.SchedulingStatus = SchedulableStatusEnum.InHeldCategory
                                Exit Try
                            End If
                            ' A missing first line, or week-assignment settings with nothing set,
                            ' marks the advert NoRequestedPlays.
                            If newAdvert.Lines.FirstOrDefault Is Nothing OrElse Not newAdvert.Lines.First.Settings.WeekAssignment.HasSettings Then
                                newAdvertModel.SchedulingStatus = SchedulableStatusEnum.NoRequestedPlays
                            End If
                        Catch ex As Exception
                        End Try

                        results.Add(newAdvertModel)
                        If progress IsNot Nothing Then
                            ' Progress moves only when an advert is added, measured against all
                            ' adverts read. The 50th of 200 adverts shows 25, and skipped adverts
                            ' leave the value where it was.
                            progress.CurrentActionProgress = ((counter + 1) / adverts.Count) * 100
                        End If
                    End If
                Next
            End If
            Return results
        End Function

        ''' <summary>
        ''' Makes the stored lines of a media item match the given list inside one ReadCommitted
        ''' transaction scope. Rows whose Reference is not in the list are deleted, lines with a
        ''' positive Reference are updated and lines with Reference 0 are inserted. Returns False
        ''' without a database object or on any exception. In the exception case the scope is
        ''' disposed without Complete, so none of the changes persist.
        ''' </summary>
        Public Async Function WriteAdvertLinesAsync(theMediaItem As MediaItem, lines As List(Of AdvertLine), silentMode As Boolean) As Task(Of Boolean)
            ___BRDebug.EnterMethod2(DebugMode.Functions, "", "WriteAdvertLinesAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\Adverts\Storage.vb", 626)
            If _MyriadDatabase Is Nothing Then
                ___BRDebug.ExitMethod2(DebugMode.Functions, "No database object", "WriteAdvertLinesAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\Adverts\Storage.vb", 629)
                Return False
            End If
            ' The connection is opened inside the scope, and Complete is called only after every
            ' delete, update and insert has run.
            Using transScope As TransactionScope = DatabaseMethods.CreateTransactionScope(Transactions.IsolationLevel.ReadCommitted)
                Dim addedLines As New List(Of AdvertLine)
                Try
                    Using theConnection As SqlConnection = Await _MyriadDatabase.GetNewDbConnectionAsync(False)
                        Dim existRefs() As Integer = Nothing

                        If lines IsNot Nothing Then
                            ' Only positive references count as existing rows. A line with a
                            ' negative Reference is neither kept from deletion, updated nor
                            ' inserted.
                            existRefs = lines.Where(Function(l) l.Reference > 0).Select(Function(l) l.Reference).ToArray
                        End If
                        Using sqlDeleteLines As New SqlCommand With {.Connection = theConnection, .CommandText = "DELETE FROM [AdvertLines] WHERE [MediaId] = @MediaId"}
                            With sqlDeleteLines
                                ' Kept references are joined as invariant integer text into the
                                ' NOT IN list. For example, references 12 and 40 give "AND
                                ' [Reference] NOT IN (12,40)". For an item that is not an advert,
                                ' or when no line has a reference, every row for the media is
                                ' deleted.
                                If theMediaItem.ItemType = MediaItemTypes.Advert AndAlso HasItems(existRefs) Then .CommandText &= " AND [Reference] NOT IN (" & Join((From i In existRefs Select ToInvariantString(i)).ToArray, ",") & ")"
                                .Parameters.AddWithValue("@MediaId", theMediaItem.MediaId)
                                If Await DatabaseMethods.ExecuteNonQueryRetryAsync(sqlDeleteLines, 5, 250) Then
                                End If
                            End With
                        End Using
                        If HasItems(lines) Then
                            'First update any existing records
                            For Each aLine In lines.Where(Function(l) l.Reference > 0)
                                ' The update matches on Reference alone, so a line whose row was
                                ' deleted above matches nothing and is not re-created.
                                Using sqlUpdate As New SqlCommand With {.Connection = theConnection, .CommandText = "UPDATE [AdvertLines] SET  
                                                    StartDateUtc = @StartDate, 
                                                    EndDateUtc = @EndDate, 
                                                    Settings = @Settings, 
                                                    AllowAdvertCollisions = @AdvertColl,
                                                    AllowContactCollisions = @ContactColl,
                                                    TailMediaId = @TailMediaId,
                                                    PositionInBreak = @PositionInBreak
                                                    WHERE Reference = @Reference"}
                                    With sqlUpdate
                                        With .Parameters
                                            .AddWithValue("@Reference", aLine.Reference)
                                            .AddWithValue("@MediaId", theMediaItem.MediaId)
                                            .AddWithValue("@StartDate", aLine.StartDateUtc)
                                            .AddWithValue("@EndDate", aLine.EndDateUtc)
                                            .AddWithValue("@Settings", JsonConvert.SerializeObject(aLine.Settings))
                                            .AddWithValue("@AdvertColl", aLine.AllowAdvertCollisions)
                                            .AddWithValue("@ContactColl", aLine.AllowContactCollisions)
                                            ' Automatic is stored as 0, and the tail id is stored
                                            ' as 0 whenever UseTailMediaItem is False. On reading,
                                            ' ReadAllAdvertLinesAsync derives the tail flag back
                                            ' from that id.
                                            .AddWithValue("@PositionInBreak", If(aLine.PositionInBreak <> AdvertLine.PositionInBreakEnum.Automatic, CInt(aLine.PositionInBreak), 0))
                                            .AddWithValue("@TailMediaId", If(aLine.UseTailMediaItem, aLine.TailMediaId, 0))
                                            If Await DatabaseMethods.ExecuteNonQueryRetryAsync(sqlUpdate, 5, 250) Then
                                            End If
                                        End With
                                    End With
                                End Using
                            Next

                            ' New lines take their StationId from each line, while MediaId always
                            ' comes from the media item passed in.
                            For Each aLine In lines.Where(Function(l) l.Reference = 0)
                                Using sqlAddLine As New SqlCommand With {.Connection = theConnection}
                                    With sqlAddLine
                                        .CommandText = "INSERT INTO [AdvertLines] (MediaId,StationId,StartDateUtc,EndDateUtc,Settings,AllowContactCollisions,AllowAdvertCollisions,PositionInBreak,TailMediaId) VALUES "
                                        .CommandText &= "(@MediaId,@StationId,@StartDate,@EndDate,@Settings,@ContactColl,@AdvertColl,@PositionInBreak,@TailMediaId);"
                                        .CommandText &= "SELECT SCOPE_IDENTITY();"
                                        With .Parameters
                                            .AddWithValue("@MediaId", theMediaItem.MediaId)
                                            .AddWithValue("@StationId", aLine.StationId)
                                            .AddWithValue("@StartDate", aLine.StartDateUtc)
                                            .AddWithValue("@EndDate", aLine.EndDateUtc)
                                            .AddWithValue("@Settings", JsonConvert.SerializeObject(aLine.Settings))
                                            .AddWithValue("@AdvertColl", aLine.AllowAdvertCollisions)
                                            .AddWithValue("@ContactColl", aLine.AllowContactCollisions)
                                            .AddWithValue("@PositionInBreak", If(aLine.PositionInBreak <> AdvertLine.PositionInBreakEnum.Automatic, CInt(aLine.PositionInBreak), 0))
                                            .AddWithValue("@TailMediaId", If(aLine.UseTailMediaItem, aLine.TailMediaId, 0))
                                        End With

                                    End With
                                    ' The SCOPE_IDENTITY value is written back into the caller's
                                    ' line, so later saves update that row instead of inserting it
                                    ' again. If a later statement makes the scope roll back, the
                                    ' Catch path resets these references to 0.
                                    aLine.Reference = Await DatabaseMethods.ExecuteScalarRetryAsync(sqlAddLine, 5, 250)
                                    ' Recorded so that the Catch path can reset references on
                                    ' exactly the lines inserted by this call.
                                    addedLines.Add(aLine)
                                End Using
                            Next
                        End If
                    End Using

                    ' Reached only when every statement succeeded. Returning inside the Using
                    ' still disposes the completed scope, which commits the work.
                    transScope.Complete()
                    ___BRDebug.ExitMethod2(DebugMode.Functions, "Success", "WriteAdvertLinesAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\Adverts\Storage.vb", 743)

                    Return True
                Catch ex As Exception
                    For Each addedLine In addedLines
                        addedLine.Reference = 0
                    Next
                    ReportError(String.Format(My.Resources.DatabaseResources.GettingAnAsyncConectionToDatabaseToWriteAdvertlinesForMediaIdValueText, theMediaItem.MediaId), ex, silentMode)
                    ___BRDebug.ExitMethod2(DebugMode.Functions, "Failed to write (with exception)", "WriteAdvertLinesAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\Adverts\Storage.vb", 749)
                    Return False

                End Try
            End Using
        End Function

    End Class

End Namespace
