' Restores a media item from the recycle folder of an earlier deleted version into a destination
' slot, which may be the same ID as the source. The destination is read first, then the recycle
' folder is checked for a media file or an XML metadata file, and only after that is any existing
' destination item deleted. With no media file, only the XML metadata is written back; otherwise
' the media file is re-imported through the normal import path and a metrics event is recorded.
' The caller's progress object is updated along the way.
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPublicData.Core
Imports GaldeLio.Multimedia6

Partial Public Class MyriadMedia
#Region "Restore Previous"


    Public Async Function RestorePreviousVersionAsync(sourceMediaId As Integer, destMediaId As Integer, deletedDateUtc As Date, progress As ProgressClass) As Task(Of BooleanResult)
        ___BRDebug.EnterMethod2(DebugMode.Exit, "")

        Dim res As ObjectResult(Of MediaItem) = Await ReadItemAsync(destMediaId)
        ' A non-empty failure or exception message aborts before anything changes. A null read
        ' result compares as not greater than "", so it falls through and counts as having no
        ' existing item at the deletion step.
        If res?.FailOrExceptionMessage > "" Then
            ___BRDebug.ExitMethod2(DebugMode.Exit, $"Failed to read existing dest item {res}", NameOf(RestorePreviousVersionAsync))
            Return New BooleanResult(res)
        End If

        ' Only the first progress action is used, and it is reused for every import stage further
        ' down.
        Dim progressItem As ProgressItem = progress?.Actions?.FirstOrDefault
        If progressItem IsNot Nothing Then
            progressItem.Caption = My.Resources.DatabaseResources.ImportingPreviousVersionEllipsisText
            progressItem.Progress = 0
            progressItem.Success = ProgressItem.SuccessEnum.Working
        End If

        'Got the existing item, now try to load the metadata from the last recycled version 
        Dim previousPath As String = GetMediaItemRecyclePath(sourceMediaId, deletedDateUtc, False, True)

        If String.IsNullOrWhiteSpace(previousPath) Then
            ___BRDebug.ExitMethod2(DebugMode.Exit, "Previous item path could not be found", NameOf(RestorePreviousVersionAsync))
            Return New BooleanResult With {.FailMessage = String.Format(My.Resources.DatabaseResources.PreviousVersionOf0ThatWasDeleted1CouldNotBeFoundText, sourceMediaId, deletedDateUtc.ToLongDateString)}
        End If

        Dim files As List(Of String) = IO.Directory.EnumerateFiles(previousPath, "*.*", IO.SearchOption.TopDirectoryOnly).ToList
        ' Picks the first top-level file whose extension the multimedia API maps to a non-zero
        ' media type, since the lambda's result is converted to Boolean.
        Dim existingFile = files.FirstOrDefault(Function(f) MultimediaApi.GetMediaTypeFromFileExtension(f))

        'Try and find an xml file
        Dim existingXmlFile As String = files.FirstOrDefault(Function(f) IO.Path.GetExtension(f).Equals(".xml", StringComparison.InvariantCultureIgnoreCase))
        ' The restore can go ahead with either file alone, so it fails only when both are missing.
        If String.IsNullOrWhiteSpace(existingFile) AndAlso String.IsNullOrWhiteSpace(existingXmlFile) Then
            ___BRDebug.ExitMethod2(DebugMode.Exit, $"No files found in {previousPath}", NameOf(RestorePreviousVersionAsync))
            Return New BooleanResult With {.FailMessage = String.Format(My.Resources.DatabaseResources.ThereNoValidPreviousVersionMediaItemOrMetadataIn0Text, previousPath)}
        End If

        If res?.Result IsNot Nothing Then
            ' Any existing destination item is deleted only once the recycle folder has been
            ' checked. A failure after this point leaves the slot empty.
            If Not Await DeleteItemAsync(destMediaId, progress, True) Then
                ___BRDebug.ExitMethod2(DebugMode.Exit, $"Failed to remove existing media item {destMediaId}", NameOf(RestorePreviousVersionAsync))
                Return New BooleanResult With {.FailMessage = String.Format(My.Resources.DatabaseResources.ExistingItemIn0CouldNotBeDeletedText, destMediaId)}
            End If
        End If

        ' Metadata-only path: every branch of the Try returns, so the import below runs only when
        ' a media file was found.
        If String.IsNullOrWhiteSpace(existingFile) Then

            'No recycled media to re-encode - so we need to just restore the metadata
            Try
                Dim item As New MediaItem(destMediaId)
                ' Elements on an XDocument looks only at the root, so the file must have a root
                ' element named mediaItem, or nothing is applied.
                Dim xItem As XElement = XDocument.Load(existingXmlFile).Elements("mediaItem").FirstOrDefault
                ' AudioFormat is cleared only when SetXml succeeds, because no audio file is
                ' restored to describe. The item is written even if SetXml fails, leaving a bare
                ' item with just the destination ID.
                If xItem IsNot Nothing AndAlso item.SetXml(xItem, False) Then item.AudioFormat = Nothing
                Return New BooleanResult(WriteItem(item, MediaItemAdditionalInfoEnum.All, WriteMediaItemFlags.WriteMetadataToFile))

            Catch ex As Exception
                Dim errMessage = ___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.ReadingMetadataFrom0Text, existingXmlFile), ex, True)
                ___BRDebug.ExitMethod2(DebugMode.Exit, errMessage, NameOf(RestorePreviousVersionAsync))
                Return New BooleanResult(errMessage, ex)
            End Try
        End If

        If String.IsNullOrWhiteSpace(existingFile) Then
            ___BRDebug.ExitMethod2(DebugMode.Exit, $"No files found in {previousPath}", NameOf(RestorePreviousVersionAsync))
            Return New BooleanResult With {.FailMessage = String.Format(My.Resources.DatabaseResources.ThereNoValidPreviousVersionMediaItemIn0Text, previousPath)}
        End If

        ' Every import stage reports into the same progress item, and normalisation is turned off
        ' for this import.
        Dim params As New ImportMediaFileParams With {.ScanFileProgress = progressItem, .ImportFileProgress = progressItem, .CreatePeakFileProgress = progressItem, .GenerateRemotePreviewsProgress = progressItem, .PostImportActionsProgress = progressItem, .NormaliseModeOverride = ImportItemBase.NormaliseModeOverrideEnum.Disabled}

        Dim result As ImportMediaFileResult = Await ImportMediaFileAsync(destMediaId, existingFile, params, True)

        If Not result.Success Then
            ___BRDebug.ExitMethod2(DebugMode.Exit, $"Failed to import from {previousPath} into {destMediaId} - {result.FailureReason}", NameOf(RestorePreviousVersionAsync))
            Return New BooleanResult With {.FailMessage = result.FailureReason}
        End If

        ' IntoSelf records whether the restore went back into the source's own slot. AgeSeconds is
        ' whole seconds since deletion, so an item deleted 90.4 seconds ago gives 90. Both values
        ' are converted to strings for the dictionary.
        Dim metricsParams As New Dictionary(Of String, String) From {{"IntoSelf", sourceMediaId.Equals(destMediaId)}, {"AgeSeconds", Math.Round((Date.UtcNow - deletedDateUtc).TotalSeconds, 0)}}
        _MyriadDatabase.MetricsWatcher.TrackEvent("Media.RestorePreviousVersion", metricsParams, Nothing)

        ___BRDebug.ExitMethod2(DebugMode.Exit, "")
        Return BooleanResult.TrueResult
    End Function

#End Region

End Class
