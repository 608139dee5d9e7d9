Imports System.IO
Imports System.Reflection
Imports System.Windows
Imports System.Windows.Media
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.Scheduling
Imports GaldeLio.MyriadMediaEngineCore6
Imports Prism.Commands

Partial Public Class DbCoreShared

    Public Shared UseDFSCompatibility As Boolean = True

    ''' <summary>
    ''' A station attribute which represents the attribute to assign to a LogItem to denote a Simulcast song in the log that should be reconciled with the simulcast station log.
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared _SimulcastSongCategory As StationAttribute

    ''' <summary>
    ''' A station attribute which represents the attribute to assign to a LogItem to denote a Simulcast link (such as network special talk) in the log that should be reconciled with the simulcast station log.
    ''' </summary>
    ''' <remarks></remarks>
    Private Shared _SimulcastLinkCategory As StationAttribute

    Private Shared _VirtualSongCategory As StationAttribute

    Public Const QAE_RECALC_THRESHOLD As Single = 0.15F
    Public Const QAE_RECALC_IT_THRESHOLD As Single = 2.0F

    ''' <summary>
    ''' Gets a new instance of a synthetic category attribute used for 'category for items that don't fit' in a logged schedule.
    ''' </summary>
    ''' <param name="stationId"></param>
    ''' <param name="itemType"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetNewVirtualCategoryStationAttribute(stationId As Integer, itemType As MediaItemTypes) As StationAttribute
        ' Each call builds a fresh attribute with a fixed negative id, the virtual category name
        ' and a green background. Callers can therefore change the result without touching any
        ' shared instance.
        Return New StationAttribute(stationId, itemType, AttributeTypeInfo.AttributesTypeEnum.Category, -101, Declarations.VIRTUAL_CATEGORY_NAME) With {.BackColor = Colors.Green}
    End Function

    Public Shared Function GetAvailableMainLogStationExports() As List(Of StationExports.IStationExportSettings)
        ' A new list of new settings objects is built on every call, so callers can keep or change
        ' it without sharing state with other callers.
        Dim r As New List(Of StationExports.IStationExportSettings) From {
            New StationExports.Myriad.MyriadMainLogFileStationExportSettings,
            New StationExports.EncoDAD.EncoDADStationExportSettings,
            New StationExports.GenericText.GenericTextStationExportSettings,
            New StationExports.GenericText.GenericTextIxdeLinStationExportSettings,
            New StationExports.GenericText.GenericTextMediaFieldOnlyStationExportSettings,
            New StationExports.GenericText.GenericTextCsvStationExportSettings,
            New StationExports.GenericText.GenericTextTsvStationExportSettings,
            New StationExports.GenericText.GenericTextPipeStationExportSettings,
            New StationExports.mAirList.mAirListPlaylistStationExportSettings,
            New StationExports.Nexgen.NexgenStationExportSettings,
            New StationExports.PlayItLive.PlayItLiveStationExportSettings,
            New StationExports.PlayoutONE.PlayoutONEStationExportSettings,
            New StationExports.Rcs.RcsZettaAsciiConStationExportSettings,
            New StationExports.StationPlaylist.StationPlaylistStationExportSettings,
            New StationExports.WideOrbit.WideOrbitAfrStationExportSettings
        }
        Return r
    End Function

    Public Shared Function GetAvailableAdvertLogStationExports() As List(Of StationExports.IStationExportSettings)
        Dim r As New List(Of StationExports.IStationExportSettings) From {
            New StationExports.Myriad.MyriadAdvertLogFileStationExportSettings,
            New StationExports.PlayoutONE.PlayoutONETrafficStationExportSettings
        }
        Return r
    End Function

    Public Shared Function GetAllAvailableStationExports() As List(Of StationExports.IStationExportSettings)
        Dim r As New List(Of StationExports.IStationExportSettings)
        ' Main-log exports come first and advert-log exports after them, each freshly created by
        ' the two methods above.
        r.AddRange(GetAvailableMainLogStationExports)
        r.AddRange(GetAvailableAdvertLogStationExports)
        Return r
    End Function

    Public Shared Sub SetDebugMode(config As DebugConfig)
        ' A null config is a silent no-op: debug is not initialised and nothing is logged.
        If config Is Nothing Then Exit Sub
        InitDebug(config, True)
        Append("Myriad Shared Debug Initialised", DebugMode.Verbose, DebugIndent.None)
    End Sub

    ''' <summary>
    ''' Creates a process using the specified command line string.
    ''' </summary>
    ''' <param name="commandLine"></param>
    ''' <param name="taskReference"></param>
    ''' <param name="taskTitle"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CreateProcessForCommandLineTool(commandLine As String, taskReference As Integer, taskTitle As String) As ObjectResult(Of Process)
        ' The debug entry logs the command line as passed in, before the Azure, silent and task
        ' sections are added.
        EnterMethod2(DebugMode.Verbose, If(commandLine, ""), "CreateProcessForCommandLineTool")
        If commandLine Is Nothing Then commandLine = ""
        ' Any non-empty Azure station key is put at the front. For example, key K and "/import x"
        ' give "/AzureStation=K /import x".
        If AzureMethods.AzureStorage.StationSetKey > "" Then
            commandLine = String.Format("/AzureStation={0} ", AzureMethods.AzureStorage.StationSetKey) & commandLine
        End If
        ' "/Silent" is added only when no "/silent" appears in any letter case. It goes in front
        ' of everything, so the example above becomes "/Silent /AzureStation=K /import x".
        If commandLine.IndexOf("/silent", StringComparison.InvariantCultureIgnoreCase) < 0 Then
            commandLine = "/Silent " & commandLine.Trim
        End If
        ' A zero task reference means no task sections are added. Otherwise the title is sanitised
        ' as a filename, cut to 50 characters and prefixed with "Task-".
        If taskReference <> 0 Then
            commandLine = ModGeneral.AddStringSection2(commandLine, "/TaskReference", taskReference.ToInvariantString, "=", False, " ")
            commandLine = ModGeneral.AddStringSection2(commandLine, "/TaskTitle", "Task-" & StringLeft(SanitiseFilename(taskTitle, ""), 50), "=", False, " ")
        End If
        Try
            ' The utility is expected in the same folder as the entry assembly's executable.
            Dim filePath = Path.Combine(Path.GetDirectoryName(Assembly.GetEntryAssembly.Location), "MyriadUtilityCL6.exe")
            If Not CheckFileExists(filePath) Then
                ' A missing utility gives a failed result with no process; the exit-log message
                ' doubles as the fail message.
                Return New ObjectResult(Of Process) With {.FailMessage = ExitMethod2(DebugMode.Verbose, $"Could not find CL Utility in '{filePath}'")}
            End If
            Dim p As New Process
            p.StartInfo.FileName = filePath
            p.StartInfo.Verb = "open"
            ' When a double quote appears anywhere after the first character, every double quote
            ' is tripled. For example, /x "a b" becomes /x """a b""". A line whose only quote is
            ' its first character is left unchanged.
            If commandLine > "" And commandLine.IndexOf(CStr(Chr(34)), StringComparison.InvariantCultureIgnoreCase) >= 1 Then commandLine = commandLine.Replace(Chr(34), Chr(34) & Chr(34) & Chr(34))
            p.StartInfo.Arguments = commandLine
            ' The process is configured but not started here; the caller must call Start. Events
            ' are enabled so the caller can handle Exited.
            p.EnableRaisingEvents = True
            ExitMethod2(DebugMode.Verbose, "Success")
            Return New ObjectResult(Of Process)(p)
        Catch ex As Exception
            ExitMethod2(DebugMode.Verbose, "Failed " & ex.Message)
            ' Any exception while building the process is returned inside the result rather than
            ' thrown.
            Return New ObjectResult(Of Process)(ex)
        End Try
    End Function

    ''' <summary>
    ''' Copies Copyright Report templates to extenal stations.
    ''' </summary>
    ''' <param name="assemblyInfo"></param>
    ''' <param name="fileLocations"></param>
    ''' <param name="forceReCopy"></param>
    ''' <remarks></remarks>
    Public Shared Sub CopyReportTemplates(assemblyInfo As Microsoft.VisualBasic.ApplicationServices.AssemblyInfo,
                                          fileLocations As SharedSettings.FileLocationsClass,
                                          ByVal forceReCopy As Boolean, ByVal silentMode As Boolean)

        Dim reportTemplatesPath = Path.Combine(fileLocations.Reports, "Copyright", "Templates")
        Try
            ' Files are copied only when the destination directory exists or could be created.
            If SharedMethods.CreateDirectory(reportTemplatesPath, silentMode) Then
                For Each filePath In Directory.EnumerateFiles(Path.Combine(assemblyInfo.DirectoryPath, "Docs", "Templates", "CopyrightReports"), "*.*")
                    Dim destPath = Path.Combine(reportTemplatesPath, Path.GetFileName(filePath))
                    Try
                        ' Existing templates are kept unless forceReCopy is set, in which case
                        ' they are overwritten. A failure on one file is reported and the loop
                        ' moves on to the next file.
                        If Not File.Exists(destPath) Or forceReCopy Then File.Copy(filePath, Path.Combine(reportTemplatesPath, Path.GetFileName(filePath)), True)
                    Catch ex As Exception
                        ReportError(String.Format(My.Resources.DatabaseResources.CopyingCopyrightReportTemplateFrom0To1Text, filePath, reportTemplatesPath), ex, silentMode)
                    End Try
                Next
            End If
        Catch ex As Exception
            ReportError(String.Format(My.Resources.DatabaseResources.CheckingCopyrightReportTemplatesIn0Text, reportTemplatesPath), ex, silentMode)
        End Try

    End Sub

    Public Shared Function GetLogItemsLegacySerialisation(ByVal items As List(Of LogItem)) As String
        ' A null list gives an empty string. An empty list also gives an empty string, because the
        ' loop does not run.
        If items Is Nothing Then Return ""
        Dim r As String = ""
        For i = 0 To items.Count - 1
            Dim item = items(i)
            Try
                Dim s As String = item.GetLegacySerialisation(False)
                If item.MediaItem IsNot Nothing Then
                    ' When a media item is attached, its intro end in seconds and its ending type
                    ' as an integer are added to that item's section.
                    s = ModGeneral.AddStringSection2(s, "HDInEn", item.MediaItem.Intro.End.TotalSeconds.ToString, "=", False, " ")
                    s = ModGeneral.AddStringSection2(s, "HDEnType", CInt(item.MediaItem.Ending).ToString, "=", False, " ")
                End If
                ' Item strings are joined with commas.
                r = r & IIf(i > 0, ",", "") & s
            Catch ex As Exception
                ' An item whose serialisation throws is logged and left out of the result.
                Append($"Error Reading Legacy Serialisation for LogItem '{item.Reference}': {ex.ToString}", DebugMode.Verbose, DebugIndent.None)
            End Try
            item = Nothing
        Next
        Return r
    End Function

    ''' <summary>
    ''' Copy logged items from the sourceLog to destination log.
    ''' </summary>
    ''' <param name="sourceLog"></param>
    ''' <param name="destLog"></param>
    ''' <param name="params"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CopyLogHour(ByVal sourceLog As MyriadLog, ByVal destLog As MyriadLog, params As CopyLogHourParams) As BooleanResult
        ' The checks run in order, and the first one that fails returns its own message.
        If sourceLog Is Nothing Then Return New BooleanResult(False, My.Resources.DatabaseResources.NoSourceLogText)
        If destLog Is Nothing Then Return New BooleanResult(False, My.Resources.DatabaseResources.NoDestinationLogText)
        If params Is Nothing Then Return New BooleanResult(False, My.Resources.DatabaseResources.NoCopyParametersText)
        If params.DirectoryDatabase Is Nothing Then Return New BooleanResult(False, My.Resources.DatabaseResources.NoDirectorySpecifiedText)
        If params.CurrentUser Is Nothing Then Return New BooleanResult(False, My.Resources.DatabaseResources.NoUserSpecifiedText)
        If Not params.CurrentUser.MyriadPermissions.Log.CanEditLog Then Return New BooleanResult(False, My.Resources.DatabaseResources.YouDoNotHavePermissionToEditLogText)
        ' The local destination time is used for the permission, same-hour and existing-hour
        ' checks. The UTC value is kept for remapping item times and for AddHour.
        Dim destStartLocal As Date = params.DestStartUtc.ToLocalTime ' resolve the destination UTC parameter to the current local time
        Dim destStartUtc As Date = params.DestStartUtc ' taking the utc 
        If Not params.CurrentUser.MyriadPermissions.CanUserEditStationHour(destLog.MyriadDatabase.DatabaseName, destLog.StationId, destStartLocal) Then Return New BooleanResult(False, String.Format(My.Resources.DatabaseResources.YouDoNotHavePermissionToEditLogHourInDatabase1Text, destStartLocal, destLog.MyriadDatabase.DatabaseName))
        Dim sourceStartLocal As Date = params.SourceStartUtc.ToLocalTime ' resolve the source UTC parameter to the current local time

        ' Copying a station's hour onto the same hour of the same station is refused.
        If sourceLog.StationId = destLog.StationId AndAlso IsSameHour(sourceStartLocal, destStartLocal) Then
            Return New BooleanResult(False, String.Format(My.Resources.DatabaseResources.CannotCopyLogHourOverItselfText, sourceStartLocal))
        End If

        ' The copy never overwrites: if the destination hour already has a start item, it fails.
        Dim destHourStartItem As ILog.HourStartItem = destLog.ReadHourStartItem(destStartLocal, True)
        If destHourStartItem IsNot Nothing Then Return New BooleanResult(False, String.Format(My.Resources.DatabaseResources.HourAlreadyExistsInDestinationStation0Text, destHourStartItem.ToString))

        ' The whole source hour is read, from its hour-start index to its last index, with all
        ' additional item information.
        Dim sourceItems As LogItems = sourceLog.ReadItems(MyriadLog.GetSequenceWithHourStartIndex(sourceStartLocal.ToUniversalTime), MyriadLog.GetSequenceWithLastIndex(sourceStartLocal), LogItemAdditionalInfoEnum.All, "", True)
        If sourceItems Is Nothing OrElse sourceItems.Count = 0 Then Return New BooleanResult(False, String.Format(My.Resources.DatabaseResources.SourceHourEmptyForValueText, sourceStartLocal.ToString))

        Dim destMyriadDatabase = destLog.MyriadDatabase

        ' firstBad holds the reference time of the advert break currently being collapsed. Its
        ' unset value is Date's default.
        Dim firstBad As Date

        ' The loop runs over a copy so that items can be removed from sourceItems while iterating.
        For Each item In sourceItems.ToList ' tolist to allow modification of collection

            ' mark this new item as having been explicitly added to the log....
            Dim newItem = item
            newItem.ItemSequence = Nothing
            newItem.PlayedDateTime = Nothing
            newItem.PlayedLength = Nothing
            newItem.PlayedLocation = Nothing
            newItem.PlayingState = LogItemPlayingStateEnum.None
            newItem.PlayingLocation = Nothing
            newItem.AutoTrimMode = LogItem.AutoTrimModeEnum.None
            newItem.AutoTrim = TimeSpan.Zero
            newItem.AutoTrimPlayRate = 1
            ' The Played bit is subtracted only when it is known to be set, which clears just that
            ' bit.
            If (newItem.ItemStatus And LogItemStatusEnum.Played) > 0 Then newItem.ItemStatus -= LogItemStatusEnum.Played
            newItem.CreatedDateTime = Date.Now
            newItem.LastEditLocationId = Nothing
            newItem.LastMajorEditAction = Nothing

            Select Case item.ItemType
                Case MyriadItemTypes.MusicDataTrigger
                    ' Music data trigger references are cleared unless the destination database
                    ' has at least one PlayoutOne external station.
                    If destMyriadDatabase.Stations.Values.Where(Function(s) s.ExternalStationType = ExternalStationTypeEnum.PlayoutOneStation).ToList.Any = False Then newItem.ItemReference = Nothing
                Case MyriadItemTypes.SubLogItem
                    ' With ResetAdvertBreaks set, each run of consecutive Good sub-log items that
                    ' share a reference time is collapsed into one blank Bad placeholder. For
                    ' example, three Good items at 10:15 leave the first one blanked and remove
                    ' the other two. A following Good item at 10:30 starts a new placeholder.
                    If params.ResetAdvertBreaks = False Then Exit Select
                    If newItem.ItemStatus = LogItemStatusEnum.Good Then
                        If firstBad = Nothing OrElse newItem.ReferenceDateTimeUtc <> firstBad Then
                            firstBad = newItem.ReferenceDateTimeUtc
                            newItem.ItemStatus = LogItemStatusEnum.Bad
                            newItem.MediaId = 0
                            newItem.ItemTitle = ""
                            newItem.ItemTitleId = 0
                            newItem.Artists.Clear()
                            ' Information slots 1 to 6 are cleared, both numeric and string.
                            For i = 1 To 6
                                newItem.Information(i) = 0
                                newItem.InformationString(i) = ""
                            Next
                            newItem.StartOffset = Nothing
                            newItem.ExtroOffset = TimeSpan.Zero
                            newItem.VolumePoints = New List(Of MediaVolumePoint)
                            newItem.ActualLength = TimeSpan.Zero
                        ElseIf newItem.ReferenceDateTimeUtc = firstBad Then
                            sourceItems.Remove(item)
                        End If
                    Else
                        ' A sub-log item that is not Good ends the current run, so a later Good
                        ' item with the same time starts a new placeholder.
                        firstBad = Nothing
                    End If
                Case Else
                    ' Any other item type also ends the current run.
                    firstBad = Nothing
            End Select

            Select Case newItem.ItemType
                Case MyriadItemTypes.SubLogItem
                    ' The MediaItemCO flag bit is cleared on sub-log items when breaks are being
                    ' reset.
                    If params.ResetAdvertBreaks Then newItem.ItemFlags = newItem.ItemFlags And Not LogItemFlagsEnum.MediaItemCO
                Case MyriadItemTypes.Music, MyriadItemTypes.Link, MyriadItemTypes.SimpleText, MyriadItemTypes.VirtualMediaItem, MyriadItemTypes.LiveTalk
                    ' Timed item types keep their minute, second and millisecond but move onto the
                    ' destination hour. For example, 09:23:45.500 copied to a 14:00 start becomes
                    ' 14:23:45.500. Other types, including sub-log items, keep their original
                    ' reference time.
                    newItem.ReferenceDateTimeUtc = destStartUtc.Add(New TimeSpan(0, 0, item.ReferenceDateTimeUtc.Minute, item.ReferenceDateTimeUtc.Second, item.ReferenceDateTimeUtc.Millisecond))
            End Select

            newItem = Nothing

        Next

        ' The surviving items are added as a new hour, with a description naming the source
        ' station and hour. A false return from AddHour becomes a generic failure message.
        If destLog.AddHour(destStartUtc, sourceItems, True, String.Format(My.Resources.GeneralResources.CopiedFromText, sourceLog.StationInfo.ToString, sourceStartLocal.ToString), True, True) Then
            Return BooleanResult.TrueResult
        Else
            Return New BooleanResult(False, My.Resources.DatabaseResources.FailedToAddHourToDestinationLogText)
        End If

    End Function

    ''' <summary>
    ''' Gets a boolean value to indicate whether the specified media item can be editing by the specified user.
    ''' </summary>
    ''' <param name="mediaId"></param>
    ''' <param name="currentUser"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CanEditMediaItem(mediaId As Integer, currentUser As MyriadUser) As Boolean

        ' A null user is allowed to edit.
        If currentUser Is Nothing Then Return True ' if there is no currentUser specified then allow the edit.

        Dim mipp = currentUser.MyriadPermissions.MediaItems

        ' Editing is allowed when personal media editing is enabled and the id lies within the
        ' user's personal range.
        If mipp.AllowEditPersonalMedia AndAlso IsInRange(mediaId, mipp.PersonalMediaRangeStartId, mipp.PersonalMediaRangeEndId) Then Return True

        ' Otherwise editing is allowed when any of the user's write ranges contains the id.
        If mipp.WriteRanges IsNot Nothing AndAlso mipp.WriteRanges.Any(Function(r) ModGeneral.IsInRange(mediaId, r.StartId, r.EndId)) Then Return True

        mipp = Nothing

        Return False

    End Function

    ''' <summary>
    ''' Gets a boolean value to indicate whether the specified media item can be editing by the specified user.
    ''' </summary>
    ''' <param name="mediaId"></param>
    ''' <param name="currentUser"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CanEditMediaItem(mediaId As Integer, currentUser As MyriadUser, silentMode As Boolean) As Boolean
        ' A refused edit shows a warning naming the media id, unless silentMode is set. The result
        ' is False either way.
        If CanEditMediaItem(mediaId, currentUser) Then Return True
        If Not silentMode Then HelperWpf.TopMostMessageBox.Show(String.Format(My.Resources.DatabaseResources.YouDoNotHaveCorrectPermissionsToEditMediaItemValueText, mediaId.ToString), GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        Return False
    End Function

End Class
