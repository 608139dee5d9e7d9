' The values of a media item and its copyright as the parameters of the Media and MediaCopyright
' writes, in the forms the item reader reads back.
Imports System.Data.SqlClient
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports Newtonsoft.Json

Partial Public Class MyriadMedia

    ''' <summary>
    ''' Adds every placeholder the UPDATE and the INSERT of a Media row can hold for the information
    ''' written. Blank text, zero ids, unset dates and default values are stored as null; times are
    ''' in seconds and dates in UTC.
    ''' </summary>
    Private Sub AddCommandParameters(mediaItem As MediaItem, command As SqlCommand, additionalInfo As MediaItemAdditionalInfoEnum, inserting As Boolean)
        With mediaItem
            command.Parameters.Add("@MediaId", SqlDbType.Int).Value = .MediaId
            command.Parameters.Add("@ExternalReference", SqlDbType.NVarChar).Value = TextOrNull(.ExternalReference, 250)
            command.Parameters.Add("@ContentType", SqlDbType.Int).Value = CInt(.ContentType)
            command.Parameters.Add("@ItemType", SqlDbType.Int).Value = CInt(.ItemType)
            command.Parameters.Add("@IsSweeper", SqlDbType.Bit).Value = .IsSweeper
            command.Parameters.Add("@ItemTitleId", SqlDbType.Int).Value = .ItemTitleId
            command.Parameters.Add("@ItemDescription", SqlDbType.NVarChar).Value = TextOrNull(.ItemDescription, 250)
            command.Parameters.Add("@DisplayAs", SqlDbType.NVarChar).Value = TextOrNull(.DisplayAs, 250)
            command.Parameters.Add("@DisplayBy", SqlDbType.NVarChar).Value = TextOrNull(.DisplayBy, 250)

            ' Main and sweeper audio live under the item's base path, so only the file name is
            ' stored; other content keeps its location as it is.
            Dim location As String = .MediaLocation
            If Not String.IsNullOrWhiteSpace(location) AndAlso (.ContentType = MediaContentTypesEnum.Main OrElse .ContentType = MediaContentTypesEnum.Sweeper) Then
                location = IO.Path.GetFileName(location)
            End If
            command.Parameters.Add("@Location", SqlDbType.NVarChar).Value = TextOrNull(location, 1024)
            command.Parameters.Add("@Levels", SqlDbType.NVarChar).Value = If(.Levels IsNot Nothing, CType(JsonConvert.SerializeObject(.Levels), Object), DBNull.Value)

            ' A new item without dates is stamped now.
            command.Parameters.Add("@CreatedDateUtc", SqlDbType.DateTime).Value = If(.CreatedDateTime.HasValue, .CreatedDateTime.Value.ToUniversalTime, DateTime.UtcNow)
            command.Parameters.Add("@LastModifiedDateUtc", SqlDbType.DateTime).Value = If(.LastModifiedDateTime.HasValue, .LastModifiedDateTime.Value.ToUniversalTime, DateTime.UtcNow)
            command.Parameters.Add("@ItemStatus", SqlDbType.Int).Value = CInt(.ItemStatus)
            command.Parameters.Add("@ItemStatusReference", SqlDbType.NVarChar).Value = If(String.IsNullOrEmpty(.ItemStatusReference), DBNull.Value, CType(.ItemStatusReference, Object))
            command.Parameters.Add("@StartDateUtc", SqlDbType.DateTime).Value = If(.StartDateTime.HasValue, CType(ModGeneral.Truncate(.StartDateTime.Value.ToUniversalTime, TimeSpan.FromSeconds(1)), Object), DBNull.Value)
            command.Parameters.Add("@EndDateUtc", SqlDbType.DateTime).Value = If(.EndDateTime.HasValue, CType(ModGeneral.Truncate(.EndDateTime.Value.ToUniversalTime, TimeSpan.FromSeconds(1)), Object), DBNull.Value)

            ' Cue points that sit at their defaults are stored as null, which the reader turns
            ' back into the same defaults.
            command.Parameters.Add("@Length", SqlDbType.Float).Value = Math.Max(.TotalLength.TotalSeconds, 0)
            command.Parameters.Add("@MediaStart", SqlDbType.Float).Value = If(.MediaLength.Start > TimeSpan.Zero, CType(.MediaLength.Start.TotalSeconds, Object), DBNull.Value)
            command.Parameters.Add("@MediaEnd", SqlDbType.Float).Value = If(.MediaLength.End < .TotalLength, CType(.MediaLength.End.TotalSeconds, Object), DBNull.Value)
            command.Parameters.Add("@IntroStart", SqlDbType.Float).Value = If(.Intro.Start > .MediaLength.Start, CType(.Intro.Start.TotalSeconds, Object), DBNull.Value)
            command.Parameters.Add("@IntroMiddle", SqlDbType.Float).Value = If(.Intro.Middle > TimeSpan.Zero, CType(.Intro.Middle.TotalSeconds, Object), DBNull.Value)
            command.Parameters.Add("@IntroEnd", SqlDbType.Float).Value = If(.Intro.End > .MediaLength.Start, CType(.Intro.End.TotalSeconds, Object), DBNull.Value)
            command.Parameters.Add("@HookStart", SqlDbType.Float).Value = If(.Hook.HasLength, CType(Math.Max(.Hook.Start.TotalSeconds, 0), Object), DBNull.Value)
            command.Parameters.Add("@HookEnd", SqlDbType.Float).Value = If(.Hook.HasLength, CType(Math.Max(.Hook.End.TotalSeconds, 0), Object), DBNull.Value)
            command.Parameters.Add("@Loops", SqlDbType.NVarChar).Value = If(.Loops IsNot Nothing AndAlso .Loops.Count > 0, JsonConvert.SerializeObject(.Loops), "")
            command.Parameters.Add("@ExtroStart", SqlDbType.Float).Value = .Extro.Start.TotalSeconds
            command.Parameters.Add("@TimeStretchOption", SqlDbType.Int).Value = IdOrNull(.TimeStretchOption)
            command.Parameters.Add("@MediaStartMediaId", SqlDbType.Int).Value = IdOrNull(.MediaLength.StartMediaId)
            command.Parameters.Add("@IntroStartMediaId", SqlDbType.Int).Value = IdOrNull(.Intro.StartMediaId)
            command.Parameters.Add("@IntroMiddleMediaId", SqlDbType.Int).Value = IdOrNull(.Intro.MiddleMediaId)
            command.Parameters.Add("@IntroEndMediaId", SqlDbType.Int).Value = IdOrNull(.Intro.EndMediaId)
            command.Parameters.Add("@HookStartMediaId", SqlDbType.Int).Value = IdOrNull(.Hook.StartMediaId)
            command.Parameters.Add("@HookEndMediaId", SqlDbType.Int).Value = IdOrNull(.Hook.EndMediaId)
            command.Parameters.Add("@ExtroStartMediaId", SqlDbType.Int).Value = IdOrNull(.Extro.StartMediaId)
            command.Parameters.Add("@MediaEndMediaId", SqlDbType.Int).Value = IdOrNull(.MediaLength.EndMediaId)

            command.Parameters.Add("@OutCue", SqlDbType.NVarChar).Value = TextOrNull(.OutCue, 250)
            command.Parameters.Add("@Ending", SqlDbType.Int).Value = CInt(.Ending)
            command.Parameters.Add("@BackColor", SqlDbType.VarChar).Value = If(.BackColor = MediaItem.DefaultBackColor, DBNull.Value, CType(.BackColor.ToString(Globalization.CultureInfo.InvariantCulture), Object))
            command.Parameters.Add("@TextColor", SqlDbType.VarChar).Value = If(.TextColor = MediaItem.DefaultTextColor, DBNull.Value, CType(.TextColor.ToString(Globalization.CultureInfo.InvariantCulture), Object))
            command.Parameters.Add("@BoundItemMediaId", SqlDbType.Int).Value = IdOrNull(.BoundItemMediaId)
            command.Parameters.Add("@BoundItemPosition", SqlDbType.Int).Value = CInt(.BoundItemPosition)

            ' The optional columns follow the same bits as the statements that name them.
            If (additionalInfo And 512) <> 0 Then command.Parameters.Add("@FirstReleaseYear", SqlDbType.SmallInt).Value = If(.FirstReleaseYear.HasValue, CType(.FirstReleaseYear.Value, Object), DBNull.Value)
            If (additionalInfo And 1024) <> 0 Then command.Parameters.Add("@AlbumId", SqlDbType.Int).Value = IdOrNull(.AlbumId)
            If (additionalInfo And 2048) <> 0 Then command.Parameters.Add("@DeleteDateUtc", SqlDbType.DateTime).Value = If(.DeleteDateTime.HasValue, CType(.DeleteDateTime.Value.ToUniversalTime, Object), DBNull.Value)
            If (additionalInfo And 8192) <> 0 Then
                command.Parameters.Add("@OriginalMediaLocation", SqlDbType.NVarChar).Value = TextOrNull(.OriginalMediaLocation, 1024)
                command.Parameters.Add("@MusicBrainzId", SqlDbType.NVarChar).Value = TextOrNull(.MusicBrainzId, 1024)
            End If
            If additionalInfo = &HFFFF Then
                command.Parameters.Add("@Revision", SqlDbType.Int).Value = .Revision
                command.Parameters.Add("@Guid", SqlDbType.UniqueIdentifier).Value = .Guid
                command.Parameters.Add("@SourceReference", SqlDbType.NVarChar).Value = TextOrNull(.SourceReference, 250)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Adds the copyright placeholders of the MediaCopyright UPDATE and INSERT (the caller adds
    ''' @MediaId). A duration that is not overridden is stored as 0, which the reader takes as
    ''' the item's own length.
    ''' </summary>
    Private Sub AddCopyrightCommandParameters(copyright As MediaCopyright, command As SqlCommand, inserting As Boolean)
        With copyright
            command.Parameters.Add("@StartOffset", SqlDbType.Float).Value = .StartOffset.TotalSeconds
            command.Parameters.Add("@CopyrightTitle", SqlDbType.NVarChar).Value = TextOrNull(.CopyrightTitle, 250)
            command.Parameters.Add("@Performer", SqlDbType.NVarChar).Value = TextOrNull(.Performer, 250)
            command.Parameters.Add("@RecordingNumber", SqlDbType.NVarChar).Value = TextOrNull(.RecordingNumber, 250)
            command.Parameters.Add("@RecordLabel", SqlDbType.NVarChar).Value = TextOrNull(.RecordLabel, 250)
            command.Parameters.Add("@ISRC", SqlDbType.NVarChar).Value = TextOrNull(.ISRC, 250)
            command.Parameters.Add("@License", SqlDbType.NVarChar).Value = TextOrNull(.License, 250)
            command.Parameters.Add("@Composer", SqlDbType.NVarChar).Value = TextOrNull(.Composer, 250)
            command.Parameters.Add("@Lyricist", SqlDbType.NVarChar).Value = TextOrNull(.Lyricist, 250)
            command.Parameters.Add("@Publisher", SqlDbType.NVarChar).Value = TextOrNull(.Publisher, 250)
            command.Parameters.Add("@Promoter", SqlDbType.NVarChar).Value = TextOrNull(.Promoter, 250)
            command.Parameters.Add("@Address", SqlDbType.NVarChar).Value = TextOrNull(.Address, 250)
            command.Parameters.Add("@PRS", SqlDbType.NVarChar).Value = TextOrNull(.PRS, 250)
            command.Parameters.Add("@TotalDuration", SqlDbType.Float).Value = If(.HasTotalDurationOverride, .TotalDuration.TotalSeconds, 0)
            command.Parameters.Add("@MusicDuration", SqlDbType.Float).Value = If(.HasMusicDurationOverride, .MusicDuration.TotalSeconds, 0)
            command.Parameters.Add("@Custom1", SqlDbType.NVarChar).Value = TextOrNull(.Custom1, 250)
            command.Parameters.Add("@Custom2", SqlDbType.NVarChar).Value = TextOrNull(.Custom2, 250)
            command.Parameters.Add("@Custom3", SqlDbType.NVarChar).Value = TextOrNull(.Custom3, 250)
            command.Parameters.Add("@Custom4", SqlDbType.NVarChar).Value = TextOrNull(.Custom4, 250)
        End With
    End Sub

    ''' <summary>
    ''' GetSuggestedUniqueExternalReferenceAsync for the synchronous writer; it runs on the pool so
    ''' a caller on the UI thread does not block the lookups it waits for.
    ''' </summary>
    Public Function GetSuggestedUniqueExternalReference(item As MediaItem) As String
        Return Task.Run(Function() GetSuggestedUniqueExternalReferenceAsync(item)).Result
    End Function

    ''' <summary>
    ''' Blank text as null, longer text cut to the column's length.
    ''' </summary>
    Private Shared Function TextOrNull(text As String, maxLength As Integer) As Object
        If String.IsNullOrWhiteSpace(text) Then Return DBNull.Value
        Return If(text.Length > maxLength, text.Substring(0, maxLength), text)
    End Function

    Private Shared Function IdOrNull(id As Integer) As Object
        If id = 0 Then Return DBNull.Value
        Return id
    End Function

End Class
