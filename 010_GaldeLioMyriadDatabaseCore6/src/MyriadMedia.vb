' Handles two jobs for media items: their future moves in the database and their numbered image
' files on disk. The move methods check whether a move exists, build a move from a data reader,
' look up the attributes a move adds or removes for a view model, and set a move's status. The
' image methods read, import and remove images. All image and thumbnail paths come from
' GetMediaItemImageFilename, so read, import and remove agree on numbering and folders. Each
' database method opens its own connection through _MyriadDatabase and turns an exception into a
' failed result carrying the ReportError message.
Imports System.Collections.Concurrent
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.IO
Imports System.Runtime.Caching
Imports GaldeLio.Common6
Imports GaldeLio.Common6.[Interface]
Imports GaldeLio.Common6.Extensions
Imports GaldeLio.Common6.IlmClient
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.DataLocations
Imports GaldeLio.MyriadDatabaseCore6.AutoPlayerScripts
Imports GaldeLio.MyriadDatabaseCore6.BusinessRules
Imports GaldeLio.MyriadDatabaseCore6.Compliance.Attributes
Imports GaldeLio.MyriadDatabaseCore6.Compliance.Logs
Imports GaldeLio.MyriadDatabaseCore6.Database
Imports GaldeLio.MyriadDatabaseCore6.FutureMoves
Imports GaldeLio.MyriadDatabaseCore6.Media
Imports GaldeLio.MyriadDatabaseCore6.Media.Scheduling
Imports GaldeLio.MyriadDatabaseCore6.PromoOnly
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.Conversion
Imports GaldeLio.MyriadMediaEngineCore6.MediaImage.ImageTypeEnum
Imports GaldeLio.MyriadPublicData.Core.Entities
Imports ElevenLabs.Models
Imports ExcelDataReader.Log
Imports Newtonsoft.Json


Partial Public Class MyriadMedia
  Implements IMedia, INotifyPropertyChanged

#Region "Private variables"

  Private _IlmClient As IlmClient.Client
  Private _PoolClient As PromoOnly.PromoOnlyClient

  ''' <summary>
  ''' Both fields point at the process-wide MemoryCache.Default, so entries stored through either
  ''' one share one store and their keys share one namespace.
  ''' </summary>
  Private Shared ReadOnly _IlmMemoryCache As Object = MemoryCache.Default
  Private Shared ReadOnly _PoolMemoryCache As Object = MemoryCache.Default


  Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
  ''' <summary>
  ''' Raised by ImportImageForMediaItemFromStream after an image is written and its thumbnails are
  ''' made, with the image number in ParamValue.
  ''' </summary>
  Public Event ActionEvent As ActionEventEventHandler

#Region "Fields"

  Private _MyriadDbConnectionString As String

  Private Const CACHE_EXPIRY_SECS As Single = 1
  Private Const MAX_CACHE_SIZE As Integer = 350

  ''' <summary>
  ''' Keyed by a pair of integers; the concurrent dictionary lets several threads read and add
  ''' entries without an outer lock.
  ''' </summary>
  Private ReadOnly _ReadItemCache As ConcurrentDictionary(Of Tuple(Of Integer, Integer), ReadItemCacheItem)
  Private ReadOnly _ReadItemCacheCleanupLock As Object
  Private ReadOnly DebugLogReadMediaCalls As Boolean

  ''' <summary>
  ''' Starts with a space and has no SELECT or FROM, so it is placed after SELECT. The correlated
  ''' subquery folds each item's artists, in ArtistIndex order, into one XML column rooted at
  ''' 'artists'. Each 'a' element holds i, n and v, so one row per media item carries all its
  ''' artists.
  ''' </summary>
  Private Const READMEDIA_BASIC_FIELDSSQL As String = " Media.MediaId,Media.Guid, Media.ExternalReference, Media.ItemTitleId, ItemTitles.ItemTitle,Media.ItemDescription,Media.DisplayAs,Media.DisplayBy, Media.[Location], Media.[Levels] ,Media.ContentType, Media.ItemType, Media.IsSweeper, Media.CreatedDateUtc, Media.LastModifiedDateUtc,Media.ItemStatus,Media.ItemStatusReference ,Media.StartDateUtc,Media.EndDateUtc,Media.Length ,Media.MediaStart,Media.IntroStart,Media.IntroMiddle,Media.IntroEnd,Media.HookStart,Media.HookEnd,Media.Loops,Media.ExtroStart,Media.MediaEnd,Media.TimeStretchOption  ,Media.MediaStartMediaId,Media.IntroStartMediaId,Media.IntroMiddleMediaId,Media.IntroEndMediaId,Media.HookStartMediaId,Media.HookEndMediaId,Media.ExtroStartMediaId,Media.MediaEndMediaId ,Media.OutCue,Media.Ending,Media.BackColor,Media.TextColor,Media.BoundItemMediaId,Media.BoundItemPosition ,(SELECT Artists.ArtistId AS i, Artists.ArtistName as n, Artists.Verified as v   FROM MediaArtists INNER JOIN        Artists ON MediaArtists.ArtistId = Artists.ArtistId   WHERE MediaId = Media.MediaId   ORDER BY ArtistIndex   FOR XML PATH('a'),ROOT ('artists')) AS AllArtists "

  Friend Const READMEDIA_INFOS_FIELDSQL As String = ",(SELECT MediaInfos.InfoType as [@type], MediaInfos.InfoIndex as [@index],StationId as [stationId]," & vbCrLf &
    "MediaInfos.InfoState as [state],MediaInfos.Value as value, MediaInfos.StringValue as stringValue" & vbCrLf &
    "FROM MediaInfos WHERE MediaInfos.MediaId=Media.MediaId" & vbCrLf &
    "ORDER BY MediaInfos.InfoType,InfoIndex" & vbCrLf &
    "FOR XML PATH('i'),ROOT ('infos')) as AllInfos"

  ''' <summary>
  ''' Leaves the subquery open after its WHERE clause; READMEDIA_SCHEDULING_FIELDSQL_SUFFIX closes
  ''' it. The two must be used together, and any text placed between them becomes part of that WHERE
  ''' clause.
  ''' </summary>
  Friend Const READMEDIA_SCHEDULING_FIELDSQL As String = ",(SELECT MediaScheduling.StationId AS s" & vbCrLf &
    vbTab & ",MediaScheduling.SchedulingItemType as t" & vbCrLf &
    vbTab & ",MediaScheduling.NumericValue as v" & vbCrLf &
    vbTab & ",MediaScheduling.NumericIntValue1 as v1" & vbCrLf &
    vbTab & ",MediaScheduling.NumericIntValue2 as v2" & vbCrLf &
    vbTab & ",MediaScheduling.NumericIntValue3 as v3" & vbCrLf &
    vbTab & ",MediaScheduling.NumericIntValue4 as v4" & vbCrLf &
    vbTab & ",MediaScheduling.NumericIntValue5 as v5" & vbCrLf &
    vbTab & ",MediaScheduling.NumericIntValue6 as v6" & vbCrLf &
    vbTab & ",MediaScheduling.NumericIntValue7 as v7" & vbCrLf &
    vbTab & ",MediaScheduling.StringValue as sv" & vbCrLf &
    "FROM MediaScheduling " & vbCrLf &
    "WHERE MediaScheduling.MediaId = Media.MediaId "

  Friend Const READMEDIA_SCHEDULING_FIELDSQL_SUFFIX As String = " ORDER BY StationId,SchedulingItemType   FOR XML PATH('i'),ROOT ('scheduling')) AS AllScheduling"

  Friend Const READMEDIA_PERSTATION_ATTRIBUTES_SQL As String = ",(SELECT MediaAttributes.StationId AS s, MediaAttributes.AttributeType AS t, MediaAttributes.AttributeIndex AS i," & vbCrLf &
    "MediaAttributes.AttributeNumber AS n, MediaAttributes.AttributeLevel AS l, MediaAttributes.ThrowDepth AS d, MediaAttributes.ThrowCount AS c, MediaAttributes.InPacket as p" & vbCrLf &
    "FROM MediaAttributes " & vbCrLf &
    "WHERE MediaAttributes.MediaId=Media.MediaId AND MediaAttributes.StationId=@AttributesStationID" & vbCrLf &
    "ORDER BY MediaAttributes.AttributeType,MediaAttributes.AttributeIndex" & vbCrLf &
    "FOR XML PATH('a'),ROOT ('attrs')) as PerStationAttrs "

  Private Const READMEDIA_ALLCATEGORIES_FIELDSQL As String = ",(SELECT MediaAttributes.AttributeIndex as i, MediaAttributes.AttributeNumber as n" & vbCrLf &
    vbTab & "FROM MediaAttributes" & vbCrLf &
    vbTab & "WHERE MediaAttributes.MediaId=Media.MediaId " & vbCrLf &
    "          AND MediaAttributes.StationId=@AttributesStationID" & vbCrLf &
    vbTab & vbTab & "  AND MediaAttributes.AttributeType=1" & vbCrLf &
    vbTab & "ORDER BY MediaAttributes.AttributeIndex" & vbCrLf &
    " FOR XML PATH('a'), ROOT ('cats')) AS PerStationCategories "

  ''' <summary>
  ''' Has no FROM keyword, so the caller supplies it. The LEFT join keeps media rows that have no
  ''' ItemTitles row; ItemTitle then reads as null.
  ''' </summary>
  Private Const READMEDIA_FROM_SELECTSQL_SUFFIX As String = " Media LEFT OUTER JOIN ItemTitles On Media.ItemTitleId = ItemTitles.ItemTitleId "

  Private ReadOnly InsertOrUpdateItemTitlesSql As Object
  Private ReadOnly InsertOrUpdateArtistsSql As Object

  Private Const READ_ITEM_STATUS_SQL As String = "SELECT TOP 1 ItemTitles.ItemTitle, Media.ItemStatus,Media.ItemStatusReference,Media.[Length], Media.LastModifiedDateUtc " & vbCrLf &
    "FROM [Media] LEFT OUTER JOIN ItemTitles ON Media.ItemTitleId=ItemTitles.ItemTitleId" & vbCrLf &
    "WHERE Media.MediaId=@MediaId"

  Private ReadOnly _DeleteExpiredMediaSemaphore As Threading.SemaphoreSlim

#End Region 'Fields


#Region "Events"

  Public Event PreviewActionEvent As PreviewActionEventEventHandler

#End Region 'Events

#End Region 'Private variables

#Region "Public properties"


#End Region 'Public properties

#Region "Private properties"

#End Region 'Private properties





#Region "Public methodes"

#End Region 'Public subs and functions

#Region "Private methodes"

#End Region


  ''' <summary>
  ''' True only when a MediaFutureMoves row exists for the item and its Reference parses as an
  ''' integer above zero. A missing row makes ExecuteScalar return Nothing, and a null Reference
  ''' parses as nothing, so both give False.
  ''' </summary>
  Public Function ReadMediaItemHasFutureMoves(mediaId As Integer) As BooleanResult
    EnterMethod2(DebugMode.Database, $"MediaId={mediaId}")

    Try
      ' ExecuteScalar needs an open connection, so this relies on GetNewDbConnection returning one
      ' already opened.
      Using Connection As SqlClient.SqlConnection = _MyriadDatabase.GetNewDbConnection(False)
        Using cmd As New SqlClient.SqlCommand("SELECT TOP 1 Reference FROM [MediaFutureMoves] WHERE [MediaId]=@MediaId", Connection)
          cmd.Parameters.Add("@MediaId", SqlDbType.Int).Value = mediaId

          Dim result As Object = cmd.ExecuteScalar

          Dim reference As Integer = 0

          If result IsNot Nothing AndAlso Integer.TryParse(result.ToString, reference) Then
            Dim hasMoves As Boolean = reference > 0

            Append($"HasFutureMoves={hasMoves})", DebugMode.Database, DebugIndent.None)

            Return New BooleanResult(hasMoves)

          End If

          Return New BooleanResult(False)

        End Using

      End Using

    Catch ex As Exception
      Dim failMessage = ReportError("checking for media item future moves in the Database", ex, True, False)
      Return New BooleanResult(ex) With {.FailMessage = failMessage}

    Finally
      ' Runs on every path, including the early returns inside the Using blocks, so the trace
      ' opened by EnterMethod2 is always closed.
      ExitMethod2(DebugMode.Database, "")

    End Try

  End Function

  ''' <summary>
  ''' Each third argument to SafeItem is the value used when the column gives nothing. Settings JSON
  ''' that is blank or fails to parse leaves Settings as Nothing instead of throwing.
  ''' </summary>
  Public Function FillMediaItemFutureMoveFromReader(reader As SqlClient.SqlDataReader) As MediaItemFutureMove
    Dim futureMove As New FutureMoves.MediaItemFutureMove

    futureMove.Reference = SafeItem(Of Integer)(reader, "Reference", 0)
    futureMove.MediaId = SafeItem(Of Integer)(reader, "MediaId", 0)
    futureMove.StationId = SafeItem(Of Integer)(reader, "StationId", 0)
    futureMove.Description = SafeItem(reader, "Description", "")

    Dim settingsJson As String = SafeItem(reader, "Settings", "")

    If Not String.IsNullOrWhiteSpace(settingsJson) Then
      Try
        futureMove.Settings = JsonConvert.DeserializeObject(Of MediaItemFutureMoveSettings)(settingsJson)
      Catch
        futureMove.Settings = Nothing
      End Try
    Else
      futureMove.Settings = Nothing
    End If

    Dim moveDate As DateTime = SafeItem(Of DateTime)(reader, "MoveDateTimeUtc", DateTime.MinValue)

    ' DateTime.MinValue is the fallback, so it means "no move date". A stored value comes back
    ' with an unspecified kind; SpecifyKind marks it as UTC without shifting the clock value.
    If moveDate > DateTime.MinValue Then
      futureMove.MoveDateTimeUtc = DateTime.SpecifyKind(moveDate, DateTimeKind.Utc)
    Else
      futureMove.MoveDateTimeUtc = Nothing
    End If

    Dim movePlays As Integer = SafeItem(Of Integer)(reader, "MovePlays", 0)

    ' Zero or negative play counts are stored as Nothing, so only a positive count sets MovePlays.
    If movePlays > 0 Then
      futureMove.MovePlays = movePlays
    Else
      futureMove.MovePlays = Nothing
    End If

    futureMove.Status = SafeItem(Of FutureMoveStatusEnum)(reader, "Status", FutureMoveStatusEnum.Pending)

    Return futureMove

  End Function


  ''' <summary>
  ''' Fills the view model's display lists from its settings. Each list is replaced only when the
  ''' matching settings list has items; otherwise the view model keeps whatever it held. Lookups
  ''' that return Nothing are dropped, so a display list can be shorter than its settings list.
  ''' </summary>
  Public Sub ResolveFutureMovesViewModelStationAttributes(itemVm As MediaItemFutureMoveViewModel, mediaItemType As MediaItemTypes)
    If itemVm.Settings IsNot Nothing Then

      If HasItems(itemVm.Settings.AttributesToAdd) Then
        Dim attributesToAdd As New List(Of StationAttribute)

        For Each Attribute In itemVm.Settings.AttributesToAdd
          Dim stationAttribute = _MyriadDatabase.GetStationAttribute(
            Attribute.StationId,
            mediaItemType,
            Attribute.AttributeType,
            Attribute.AttributeNumber
            )

          If Not stationAttribute Is Nothing Then
            attributesToAdd.Add(stationAttribute)
          End If

        Next
        itemVm.AttributeInfosToAdd = New ObjectModel.ObservableCollection(Of StationAttribute)(attributesToAdd)

      End If


      If HasItems(itemVm.Settings.AttributesToRemove) Then
        Dim attributesToRemove As New List(Of StationAttribute)

        For Each Attribute In itemVm.Settings.AttributesToRemove
          ' AttributeNumber -1 stands for every attribute of that type. Such an entry is built
          ' locally with an "ALL" description instead of being looked up. For example, type
          ' Categories gives "ALL Categories", and another type whose enum description is "X"
          ' gives "ALL Xs".
          If Attribute.AttributeNumber = -1 Then
            Dim stationAttribute As New StationAttribute(
              Attribute.StationId,
              mediaItemType,
              Attribute.AttributeType,
              Attribute.AttributeNumber,
              ""
              )

            If Attribute.AttributeType = AttributeTypeInfo.AttributesTypeEnum.Categories Then
              stationAttribute.Description = "ALL Categories"
            Else
              stationAttribute.Description = "ALL " & EnumDescription(Attribute.AttributeType) & "s"
            End If

            If Not stationAttribute Is Nothing Then
              attributesToRemove.Add(stationAttribute)
            End If

          Else
            Dim stationAttribute = _MyriadDatabase.GetStationAttribute(
              Attribute.StationId,
              mediaItemType,
              Attribute.AttributeType,
              Attribute.AttributeNumber
              )

            If Not stationAttribute Is Nothing Then
              attributesToRemove.Add(stationAttribute)
            End If

          End If

        Next
        itemVm.AttributeInfosToRemove = New ObjectModel.ObservableCollection(Of StationAttribute)(attributesToRemove)

      End If

    End If

  End Sub


  ''' <summary>
  ''' A reference of zero or below is rejected before any connection is opened.
  ''' </summary>
  Public Function UpdateMediaItemFutureMoveStatus(reference As Integer, status As FutureMoveStatusEnum) As BooleanResult
    EnterMethod2(DebugMode.Database, $"reference={reference}, Status={status}")

    Try
      If reference <= 0 Then
        Return New BooleanResult(False) With {.FailMessage = My.Resources.DatabaseResources.InvalidMediaItemFutureMoveReferenceText}
      End If

      Using Connection As SqlClient.SqlConnection = _MyriadDatabase.GetNewDbConnection(False)
        Using cmd As New SqlClient.SqlCommand("UPDATE [MediaFutureMoves] SET [Status]=@Status WHERE [Reference]=@Reference", Connection)
          cmd.Parameters.Add("@Status", SqlDbType.Int).Value = CInt(status)
          cmd.Parameters.Add("@Reference", SqlDbType.Int).Value = reference

          Dim rowsUpdated As Integer = cmd.ExecuteNonQuery

          If rowsUpdated <= 0 Then
            Append($"No rows updated for Reference {reference}", DebugMode.Database, DebugIndent.None)
          End If

          Append(If(rowsUpdated > 0, "OK", "Failed"), DebugMode.Database, DebugIndent.None)

          ' Success means at least one row matched the reference. Zero rows gives False with the
          ' resource message, and no exception is raised.
          Return New BooleanResult(rowsUpdated > 0) With {.FailMessage = If(rowsUpdated > 0, Nothing, My.Resources.DatabaseResources.NoRowsWereUpdatedText)}

        End Using

      End Using

    Catch ex As Exception
      Dim failMessage = ReportError("updating a media item future move status in the Database", ex, True, False)
      Return New BooleanResult(ex) With {.FailMessage = failMessage}

    Finally
      ExitMethod2(DebugMode.Database, "")

    End Try

  End Function


  ''' <summary>
  ''' Builds base path, "\", an optional "Thumbs\" folder, the item's file title, "-n" for n above
  ''' 1, and a type suffix. With file title T, image 2 as a small thumbnail gives
  ''' base\Thumbs\T-2-Small.png, and image 1 uncropped gives base\T.ext, using the default extension
  ''' from settings. An invalid id gives "".
  ''' </summary>
  Public Function GetMediaItemImageFilename(mediaId As Integer, locationType As LocationTypeEnum, imageNumber As Integer, thumbnail As MyriadMediaEngineCore6.MediaImage.ImageTypeEnum) As String
    If Not IsMediaIdValid(mediaId) Then
      Return ""
    End If

    Dim imageFn As String = GetMediaItemBasePath(mediaId, locationType)

    ' The base path may come without a trailing separator; the one added here keeps the folder and
    ' the file title apart.
    If Not imageFn.EndsWith("\") Then
      imageFn &= "\"
    End If

    Select Case thumbnail
      Case MediaImage.ImageTypeEnum.SmallThumbnail, MediaImage.ImageTypeEnum.MediumThumbnail
        Const SUBFOLDER As String = "Thumbs\"
        imageFn &= SUBFOLDER
      Case Else
    End Select

    imageFn &= GetMediaItemFileTitle(mediaId)

    If imageNumber > 1 Then
      ' We need to step for the 2nd, 3rd image etc.
      imageFn = imageFn & "-" & imageNumber
    End If

    ' Image types not listed here get no extension at all.
    Select Case thumbnail
      Case MediaImage.ImageTypeEnum.UncroppedImage
        imageFn = imageFn & "." & _MyriadDatabase.DatabaseSettings.Media.DefaultImageFileExtension
      Case MediaImage.ImageTypeEnum.SmallThumbnail
        imageFn &= "-Small.png"
      Case MediaImage.ImageTypeEnum.MediumThumbnail
        imageFn &= "-Medium.png"
    End Select

    Return imageFn
  End Function

  ''' <summary>
  ''' Walks image numbers from 1 upward and stops at the first number with no file. A gap in the
  ''' numbering therefore hides every image after it, which is why RemoveItemImageAsync closes gaps.
  ''' The list is empty when image 1 is missing.
  ''' </summary>
  Public Function ReadItemImages(mediaId As Integer, firstOnly As Boolean) As List(Of MediaImage)
    Try
      Dim images As New List(Of MediaImage)

      Dim imageNumber As Integer = 1


      Dim mediaImage As New MediaImage()


      Dim locationType As LocationTypeEnum? = Nothing

      Do
        Dim imageFn As String = Nothing

        ' The cache is checked only while no location has been chosen or the cache is still the
        ' chosen one. Once an image is found locally, later numbers skip the cache.
        If MyriadDatabase.IsLocalCacheActive Then
          If Not locationType.HasValue OrElse locationType.Value = LocationTypeEnum.Cached Then
            ' Check cache first to see if we have a local copy. If we find one we'll then read all subsequent
            ' images from the cache too.
            Dim cachedImageFn = GetMediaItemImageFilename(mediaId, LocationTypeEnum.Cached, imageNumber, MediaImage.ImageTypeEnum.UncroppedImage)
            If File.Exists(cachedImageFn) Then
              locationType = LocationTypeEnum.Cached
              imageFn = cachedImageFn
            End If
          End If
        End If

        If imageFn Is Nothing Then
          imageFn = GetMediaItemImageFilename(mediaId, LocationTypeEnum.Local, imageNumber,
                                              MediaImage.ImageTypeEnum.UncroppedImage)

          ' If we can't find a local image we return nothing - media images MUST be held locally.
          If Not File.Exists(imageFn) Then
            Exit Do
          End If
          locationType = LocationTypeEnum.Local

        End If

        ' Thumbnail paths are derived from the same location as the image and are not checked for
        ' existence.
        Dim smallThumbnailLocation = GetMediaItemImageFilename(mediaId, locationType.Value,
                                                               imageNumber,
                                                               MediaImage.ImageTypeEnum.SmallThumbnail)
        Dim mediumThumbnailLocation = GetMediaItemImageFilename(mediaId, locationType.Value,
                                                                imageNumber,
                                                                MediaImage.ImageTypeEnum.MediumThumbnail)

        mediaImage = New MediaImage With {
            .Location = imageFn,
            .SmallThumbnailLocation = smallThumbnailLocation,
            .MediumThumbnailLocation = mediumThumbnailLocation
          }

        images.Add(mediaImage)

        ' With firstOnly the list holds at most one image.
        If firstOnly Then Exit Do

        imageNumber += 1

      Loop


      Return images


    Catch ex As Exception

    End Try

    ' Any exception ends up here, so callers get Nothing, which is distinct from an empty list
    ' meaning "no images".
    Return Nothing
  End Function

  ''' <summary>
  ''' Resolves one numbered image, preferring the local cache when it is active and holds the file,
  ''' and otherwise the local store.
  ''' </summary>
  Public Function ReadItemImage(mediaId As Integer, imageNumber As Integer) As ObjectResult(Of MediaImage)
    Try
      Dim locationType As LocationTypeEnum? = Nothing

      Dim imageFn As String = Nothing

      If MyriadDatabase.IsLocalCacheActive Then
        If Not locationType.HasValue Then
          ' Check cache first to see if we have a local copy. If we find one we'll then read all subsequent
          ' images from the cache too.
          Dim cachedImageFn = GetMediaItemImageFilename(mediaId, LocationTypeEnum.Cached, imageNumber, MyriadMediaEngineCore6.MediaImage.ImageTypeEnum.UncroppedImage)
          If File.Exists(cachedImageFn) Then
            locationType = LocationTypeEnum.Cached
            imageFn = cachedImageFn
          End If
        End If
      End If

      If imageFn Is Nothing Then
        imageFn = GetMediaItemImageFilename(mediaId, LocationTypeEnum.Local, imageNumber,
                                            MyriadMediaEngineCore6.MediaImage.ImageTypeEnum.UncroppedImage)

        ' If we can't find a local image we return nothing - media images MUST be held locally.
        If Not File.Exists(imageFn) Then
          ' A missing image gives an empty result with no failure message, while an exception
          ' gives a result carrying the message.
          Return New ObjectResult(Of MediaImage)
        End If
        locationType = LocationTypeEnum.Local

      End If

      Dim smallThumbnailLocation = GetMediaItemImageFilename(mediaId, locationType.Value,
                                                             imageNumber,
                                                             MyriadMediaEngineCore6.MediaImage.ImageTypeEnum.SmallThumbnail)
      Dim mediumThumbnailLocation = GetMediaItemImageFilename(mediaId, locationType.Value,
                                                              imageNumber,
                                                              MyriadMediaEngineCore6.MediaImage.ImageTypeEnum.MediumThumbnail)

      Dim mediaImage = New MediaImage With {
        .Location = imageFn,
        .SmallThumbnailLocation = smallThumbnailLocation,
        .MediumThumbnailLocation = mediumThumbnailLocation
      }

      Return New ObjectResult(Of MediaImage)(mediaImage)

    Catch ex As Exception
      Dim failMessage = ReportError($"Reading image for MediaId {mediaId}, ImageNumber {imageNumber}", ex, True, False)
      Return New ObjectResult(Of MediaImage)(failMessage, ex)

    End Try

  End Function


  ''' <summary>
  '''  Imports Image replacing the existing image if this exists
  ''' </summary>
  ''' <param name="mediaId"></param>
  ''' <param name="imageStream"></param>
  ''' <remarks></remarks>
  Public Function ImportImageForMediaItemFromStream(mediaId As Integer, imageStream As Stream, imageNumber As Integer) As ObjectResult(Of MediaImage)

    ' A null or empty stream returns Nothing rather than a failed result;
    ' ImportImageForMediaItemInternal handles this with ?.
    If imageStream Is Nothing OrElse imageStream.Length <= 0 Then
      Return Nothing ' Nothing to import.
    End If

    ' Paths are built before the Try so that the error message in the Catch can name the target
    ' location.
    Dim image As New MediaImage With {
      .Location = GetMediaItemImageFilename(mediaId, LocationTypeEnum.Local, imageNumber,
                                            MediaImage.ImageTypeEnum.UncroppedImage),
      .SmallThumbnailLocation = GetMediaItemImageFilename(mediaId, LocationTypeEnum.Local, imageNumber,
                                                          MediaImage.ImageTypeEnum.SmallThumbnail),
      .MediumThumbnailLocation = GetMediaItemImageFilename(mediaId, LocationTypeEnum.Local, imageNumber,
                                                           MediaImage.ImageTypeEnum.MediumThumbnail)
    }
    Try
      ' Copy image across to new location

      If CheckFileExists(image.Location) Then
        ' The old file must go first, because FileMode.CreateNew below throws when the file
        ' already exists.
        GeneralEx.DFSDelete(image.Location)
      End If

      Using fileStream As New FileStream(image.Location, FileMode.CreateNew, FileAccess.ReadWrite, FileShare.None)
        ' CopyTo reads from the stream's current position, so the caller must leave the stream at
        ' the start of the image data.
        imageStream.CopyTo(fileStream)
      End Using

      Try
        ' Clears only the read-only flag; if that fails the import still goes on.
        File.SetAttributes(image.Location, File.GetAttributes(image.Location) And Not FileAttributes.ReadOnly)
      Catch ex As Exception

      End Try

      ' Remove the hash reference to force the image to be reloaded into cache
      If imageNumber = 1 Then
        ' Only image 1 has a hash file. It sits in the Thumbs folder beside the image and is named
        ' after the item's file title.
        Dim hashFn = Path.Combine(Path.GetDirectoryName(image.Location), "Thumbs", GetMediaItemFileTitle(mediaId) + ".imghash")
        If CheckFileExists(hashFn) Then
          Try
            GeneralEx.DFSDelete(hashFn)
          Catch ex As Exception
          End Try
        End If
      End If

      ' Thumbnail failures are reported inside CreateItemImageThumbnails; its False result does
      ' not fail the import.
      CreateItemImageThumbnails(image)

      RaiseEvent ActionEvent(Me, New MyriadMediaActionEventArgs(mediaId, MyriadMedia.MyriadMediaEventArgsBase.ActionFlags.ImportImageForMediaItem) With {.ParamValue = imageNumber})

      Return New ObjectResult(Of MediaImage)(image)
    Catch ex As Exception
      Dim failMessage As String = ReportError(String.Format(My.Resources.DatabaseResources.ImportingAnImageStreamInto0ForMediaIdText, image.Location, mediaId),
                                              ex, True, False)
      Return New ObjectResult(Of MediaImage)(failMessage, ex)

    End Try


  End Function

  ''' <summary>
  ''' Always replaces an existing image of that number.
  ''' </summary>
  Public Function ImportImageForMediaItem(mediaId As Integer, filename As String, imageNumber As Integer, silentMode As Boolean) As MyriadMediaEngineCore6.MediaImage

    Return ImportImageForMediaItemInternal(mediaId, filename, imageNumber, True, silentMode)

  End Function


  ''' <summary>
  ''' Imports the image file as the item's image of that number, with its thumbnails. With
  ''' replaceExisting False an image already held under that number is kept and returned.
  ''' Nothing when the import fails.
  ''' </summary>
  Private Function ImportImageForMediaItemInternal(mediaId As Integer, filename As String, imageNumber As Integer, replaceExisting As Boolean, silentMode As Boolean) As MediaImage
    If Not replaceExisting Then
      Dim existingFn = GetMediaItemImageFilename(mediaId, LocationTypeEnum.Local, imageNumber, MediaImage.ImageTypeEnum.UncroppedImage)
      ' The existing image is matched by full path, ignoring case, among those ReadItemImages
      ' finds. If a gap in numbering stops that scan earlier, or the scan picks the cached copy,
      ' the match gives Nothing.
      If File.Exists(existingFn) Then Return ReadItemImages(mediaId, False)?.FirstOrDefault(Function(i) String.Equals(i.Location, existingFn, StringComparison.OrdinalIgnoreCase))
    End If
    Try
      Using stream = File.OpenRead(filename)
        ' The Return inside Using closes the file only after the import has finished reading it.
        ' ?.Result gives Nothing both for an empty file and for a failed import, which has already
        ' been reported.
        Return ImportImageForMediaItemFromStream(mediaId, stream, imageNumber)?.Result
      End Using
    Catch ex As Exception
      ' silentMode only reaches errors from opening the file; errors inside the stream import are
      ' reported there.
      ReportError($"importing image '{filename}' for MediaId {mediaId}", ex, silentMode, False)
      Return Nothing
    End Try
  End Function

  ''' <summary>
  ''' Writes the image's small and medium thumbnails beside it as PNG, scaled down to fit the sizes
  ''' the database settings give. False when the image can't be read or written.
  ''' </summary>
  Public Function CreateItemImageThumbnails(image As MediaImage) As Boolean
    If image Is Nothing OrElse Not File.Exists(image.Location) Then Return False
    Try
      Dim source As System.Windows.Media.Imaging.BitmapSource
      Using stream = File.OpenRead(image.Location)
        ' OnLoad decodes the whole image before the stream is closed at the end of the Using;
        ' without it, later reads of source would hit a closed stream.
        source = System.Windows.Media.Imaging.BitmapFrame.Create(stream, System.Windows.Media.Imaging.BitmapCreateOptions.None, System.Windows.Media.Imaging.BitmapCacheOption.OnLoad)
      End Using
      ' Both thumbnails are scaled from the single decoded source, so the file is read once.
      WriteImageThumbnail(source, image.SmallThumbnailLocation, MyriadDatabase.DatabaseSettings.Media.SmallImageThumbnailSize)
      WriteImageThumbnail(source, image.MediumThumbnailLocation, MyriadDatabase.DatabaseSettings.Media.MediumImageThumbnailSize)
      Return True
    Catch ex As Exception
      ReportError($"creating the thumbnails of image '{image.Location}'", ex, True, False)
      Return False
    End Try
  End Function

  Private Shared Sub WriteImageThumbnail(source As System.Windows.Media.Imaging.BitmapSource, location As String, size As System.Windows.Size)
    If String.IsNullOrEmpty(location) Then Return
    ' Fits the image inside the size box without enlarging it. For a 1000x500 image and a 100x100
    ' box, the scale is min(1, min(0.1, 0.2)) = 0.1, giving 100x50. A 50x50 image gets a scale of
    ' 1 and stays unchanged.
    Dim scale As Double = Math.Min(1, Math.Min(size.Width / source.PixelWidth, size.Height / source.PixelHeight))
    Dim thumbnail As New System.Windows.Media.Imaging.TransformedBitmap(source, New System.Windows.Media.ScaleTransform(scale, scale))
    ' Thumbnail paths include the Thumbs folder, which may not exist yet.
    Directory.CreateDirectory(Path.GetDirectoryName(location))
    Dim encoder As New System.Windows.Media.Imaging.PngBitmapEncoder
    encoder.Frames.Add(System.Windows.Media.Imaging.BitmapFrame.Create(thumbnail))
    ' FileMode.Create overwrites any earlier thumbnail at that path.
    Using stream As New FileStream(location, FileMode.Create)
      encoder.Save(stream)
    End Using
  End Sub

  ''' <summary>
  ''' Deletes the item's image of that number with its thumbnails; the images after it move down
  ''' one number, so the numbers stay without a gap. False when a file can't be deleted or moved.
  ''' </summary>
  Public Async Function RemoveItemImageAsync(mediaId As Integer, imageNumber As Integer, silentMode As Boolean) As Task(Of Boolean)
    Dim imageTypes = {MediaImage.ImageTypeEnum.UncroppedImage, MediaImage.ImageTypeEnum.SmallThumbnail, MediaImage.ImageTypeEnum.MediumThumbnail}
    Try
      ' The file work runs on a thread-pool thread, and Await passes any exception from it on to
      ' the Catch below.
      Await Task.Run(Sub()
                       For Each imageType In imageTypes
                         Dim fn = GetMediaItemImageFilename(mediaId, LocationTypeEnum.Local, imageNumber, imageType)
                         If File.Exists(fn) Then GeneralEx.DFSDelete(fn)
                       Next
                       ' Each later image and its thumbnails move down by one number until a
                       ' number has no image file. For example, removing 2 of 4 deletes 2, moves 3
                       ' to 2 and 4 to 3, then stops at 5. Each move's target was freed by the
                       ' delete or the previous move, so File.Move finds no existing file.
                       Dim n As Integer = imageNumber + 1
                       Do While File.Exists(GetMediaItemImageFilename(mediaId, LocationTypeEnum.Local, n, MediaImage.ImageTypeEnum.UncroppedImage))
                         For Each imageType In imageTypes
                           Dim fn = GetMediaItemImageFilename(mediaId, LocationTypeEnum.Local, n, imageType)
                           If File.Exists(fn) Then File.Move(fn, GetMediaItemImageFilename(mediaId, LocationTypeEnum.Local, n - 1, imageType))
                         Next
                         n += 1
                       Loop
                     End Sub)
      Return True
    Catch ex As Exception
      ' Files deleted or moved before the failure stay as they are; nothing is rolled back.
      ReportError($"removing image {imageNumber} of MediaId {mediaId}", ex, silentMode, False)
      Return False
    End Try
  End Function

End Class
