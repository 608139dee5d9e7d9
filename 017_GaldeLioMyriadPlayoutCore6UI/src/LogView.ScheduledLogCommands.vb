' Code for the scheduled-log toolbar commands of LogView: importing log files into the log,
' merging or removing adverts, mixing down or exporting the highlit hour, sending to station
' exports, replicating and copying hours. Most actions start from the highlit item in
' _VisibleLogViewItems and fall back to the current local hour when nothing is highlit. The
' actions that touch log tables or schedule adverts stop in RemoteMode, or when _Log is not a
' MyriadLog or the database is not a full MyriadDatabase. Scheduling and replication are not done
' here; this code raises ScheduleHours and ReplicateItem with computed ranges or items for outside
' handlers. Each command property only wraps its backing field, and the Can* functions decide when
' a command is enabled.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Linq.Expressions
Imports System.Runtime.CompilerServices
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Markup
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Audio
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Common6.UI
Imports GaldeLio.Directory6
Imports GaldeLio.Directory6.CoreData
Imports GaldeLio.HardCoreClient6
Imports GaldeLio.Localisation
Imports GaldeLio.Multimedia6
Imports GaldeLio.Multimedia6.Encoding
Imports GaldeLio.Multimedia6.MediaChecking
Imports GaldeLio.Multimedia6.UI
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.Connections
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.My.Resources
Imports GaldeLio.MyriadDatabaseCore6.StationExports
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadDatabaseCore6.UI.My.Resources
Imports GaldeLio.MyriadDatabaseCore6.UI.Scheduling
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.MyriadPlayoutCore6.UI.My.Resources
Imports GaldeLio.MyriadPublicData.Core
Imports GaldeLio.SmoothStream6
Imports GongSolutions.Wpf.DragDrop
Imports Microsoft.Win32
Imports Telerik.Windows
Imports Telerik.Windows.Controls
Imports Prism.Commands

Partial Public Class LogView
    Inherits UserControl

#Region "Class Private Variables"
#End Region
#Region "Class Events"
#End Region
#Region "Toolbar Bindable Properties"

    ''' <summary>
    ''' Finds the local start of the first hour whose start-of-hour row is free of the HasErrors
    ''' flag, searching from a default start. The default comes from the highlit item, or else the
    ''' current hour, and is pushed past the last sequence already in the shared playout log. If the
    ''' query finds no row or fails, the method returns that default hour.
    ''' </summary>
    Private Function GetFirstHourThatNeedsImporting() As DateTime
        'if not our DB or in RemoteMode then return nothing
        If (RemoteMode = True) OrElse (TypeOf _Log IsNot MyriadLog) Then Return Nothing

        'open connection to source DB
        Dim sourceMyriadDatabase As MyriadDatabaseBase = _MyriadDatabaseBasic
        ' The lookup below runs SQL straight against the log table, which only a local
        ' MyriadDatabase connection allows.
        If (TypeOf sourceMyriadDatabase IsNot MyriadDatabase) Then Return Nothing 'we can't import from a remote DB or remote station
        Dim SourceDB As MyriadDatabase = DirectCast(sourceMyriadDatabase, MyriadDatabase)

        'find first valid hour
        Dim DefaultStartingSequenceBase As Integer = 0
        ' HighlitIndex must be 0 or more as well as HighlitItem being set, so a stale highlight
        ' with a negative index is ignored.
        If (_VisibleLogViewItems?.HighlitItem?.LogItem IsNot Nothing) AndAlso (_VisibleLogViewItems.HighlitIndex >= 0) Then
            Dim SourceItem As LogItem = _VisibleLogViewItems.HighlitItem.LogItem : DefaultStartingSequenceBase = SourceItem.SequenceBase
            ' A highlit start-of-hour row with Reference 0 is returned at once as the answer, with
            ' no query.
            If (SourceItem.ItemType = MyriadItemTypes.StartOfHour) And (SourceItem.Reference = 0) Then Return SourceItem.SequenceBaseDateTimeUtc.ToLocalTime
            SourceItem = Nothing
        End If
        ' No usable highlight: start from the current hour, for example 14:00 when the clock reads
        ' 14:37.
        If (DefaultStartingSequenceBase = 0) Then
            DefaultStartingSequenceBase = LogItemSequence.GetSequenceBaseFromUtcDateTime(Date.Today.AddHours(Now.Hour))
        End If

        'get last item in log
        Dim StartLogSequence As LogItemSequence = sourceMyriadDatabase.GetSharedPlayoutLog(StationId, False).ReadLastSequence
        ' A SequenceBase of 0 means the shared log has no last sequence, so the default start is
        ' kept.
        If (StartLogSequence.SequenceBase > 0) Then
            Dim NowUTCSequenceTime As DateTime = LogItemSequence.GetUtcDateTimeFromSequenceBase(StartLogSequence.SequenceBase)
            Dim StartUTCSequenceTime As DateTime = LogItemSequence.GetUtcDateTimeFromSequenceBase(DefaultStartingSequenceBase)
            ' When the log already holds sequences later than the default start, the search starts
            ' from one hour after the last sequence's time. For example, a last sequence at 09:00
            ' and a default of 07:00 move the start to 10:00.
            If NowUTCSequenceTime > StartUTCSequenceTime.ToUniversalTime Then
                'start from last hour with sequence in log
                DefaultStartingSequenceBase = LogItemSequence.GetSequenceBaseFromUtcDateTime( _
                                NowUTCSequenceTime.ToLocalTime.AddHours(1))
            End If
        End If

        'search for first hour/sequence with no start of hour - in the log, not the database of only shown items (otherwise messes with dynamic filtering).
        Try
            ' The outer Try catches a failure to open the connection, and the inner one catches
            ' query failures. Both only report the error and fall through to the default result.
            Using ConnectionDb As SqlConnection = SourceDB.GetNewDbConnection(False)
                Try
                    ' The table name cannot be a SQL parameter, so it is spliced in with brackets.
                    ' The item type, flag mask and starting sequence are bound as parameters.
                    Dim SqlSelect As String = "SELECT TOP 1 SequenceBase FROM [" + DirectCast(_Log, MyriadLog).TableName + "] " + _
                        "WHERE ItemType=@ItemType And (ItemFlags & @ItemFlags)=0 " + _
                        "And [SequenceBase]>=@StartSequenceBase ORDER by SequenceBase ASC"

                    Using SqlCommand As New SqlCommand(SqlSelect, ConnectionDb)
                        SqlCommand.Parameters.Add("@ItemType", SqlDbType.Int).Value = MyriadItemTypes.StartOfHour
                        ' The bitwise AND is zero only when the HasErrors bit is clear, so hours
                        ' flagged with errors are skipped.
                        SqlCommand.Parameters.Add("@ItemFlags", SqlDbType.Int).Value = LogItemFlagsEnum.HasErrors
                        SqlCommand.Parameters.Add("@StartSequenceBase", SqlDbType.Int).Value = DefaultStartingSequenceBase
                        Using SqlReader As SqlDataReader = SqlCommand.ExecuteReader
                            ' With ORDER BY ascending and TOP 1, the first row read is the
                            ' earliest qualifying hour. SafeItem keeps the current default if the
                            ' column value cannot be read.
                            If SqlReader.Read = True Then
                                DefaultStartingSequenceBase = DatabaseMethods.SafeItem(SqlReader, "SequenceBase", DefaultStartingSequenceBase)
                                Return LogItemSequence.GetUtcDateTimeFromSequenceBase(DefaultStartingSequenceBase).ToLocalTime
                            End If
                        End Using 'SqlReader
                    End Using 'SqlCommand
                Catch ex As Exception
                    ReportError(PlayoutStringResources.ReadingFirstHourInDatabaseThatNeedsLogsImportingText, ex, False)
                End Try
            End Using 'ConnectionDB
        Catch ex As Exception
            'assume database is invalid 
            ReportError(PlayoutStringResources.CouldNotOpenConnectionToDatabaseToFindFirstHourThatNeedsLogsImportingText, ex, False)
        End Try

        Return LogItemSequence.GetUtcDateTimeFromSequenceBase(DefaultStartingSequenceBase).ToLocalTime
    End Function

    ''' <summary>
    ''' Like the other command properties here, this only stores and returns its DelegateCommand;
    ''' creating the command and choosing its execute and can-execute methods happen elsewhere.
    ''' </summary>
    Public Property FillHourRangeInLogCommand As DelegateCommand Implements IViewTileScheduledLog.FillHourRangeInLogCommand
        Get
            Return _FillHourRangeInLogCommand
        End Get
        Set
            _FillHourRangeInLogCommand = Value
        End Set
    End Property

    ''' <summary>
    ''' Importing needs a local session, a signed-in user and the log mass-edit permission. Any one
    ''' missing disables the command.
    ''' </summary>
    Private Function CanExecuteImportIntoLog() As Boolean
        If RemoteMode = True Then Return False
        If _CurrentUser Is Nothing Then Return False
        If (_CurrentUser IsNot Nothing) AndAlso (_CurrentUser.MyriadPermissions.Log.CanMassEditLog = False) Then Return False
        Return True
    End Function

    Public Property ImportHourIntoLogCommand As DelegateCommand Implements IViewTileScheduledLog.ImportHourIntoLogCommand
        Get
            Return _ImportHourIntoLogCommand
        End Get
        Set
            _ImportHourIntoLogCommand = Value
        End Set
    End Property

    Public Property ImportEntireLogFileIntoLogCommand As DelegateCommand Implements IViewTileScheduledLog.ImportEntireLogFileIntoLogCommand
        Get
            Return _ImportEntireLogFileIntoLogCommand
        End Get
        Set
            _ImportEntireLogFileIntoLogCommand = Value
        End Set
    End Property

    ''' <summary>
    ''' Imports every hour a log file holds into the open log, from the hour the user picks; the
    ''' view then jumps to that hour.
    ''' </summary>
    Private Async Sub ImportEntireLogFileIntoLogAsync()
        ' The same guard as GetFirstHourThatNeedsImporting: imports go straight into a local
        ' MyriadLog table.
        If RemoteMode OrElse TypeOf _Log IsNot MyriadLog Then Return
        Dim openFileDialog As New Microsoft.Win32.OpenFileDialog With {
            .Filter = "Supported File Types|*.cls;*.csv;*.xml;*.log;*.asc;*.mml|All Files (*.*)|*.*",
            .Title = PlayoutStringResources.ImportAnEntireLogFileMenuText,
            .CheckFileExists = True,
            .Multiselect = False}
        ' The string comparison is true only for a non-empty path, so an unset preference leaves
        ' the dialog at its own default folder.
        If CurrentUser?.Preferences IsNot Nothing AndAlso CurrentUser.Preferences.LogItems.LastImportPath > "" Then openFileDialog.InitialDirectory = CurrentUser.Preferences.LogItems.LastImportPath
        If openFileDialog.ShowDialog(Window.GetWindow(Me)) <> True Then Return
        ' The folder of the chosen file is remembered, only after the user confirms, so the next
        ' import opens there.
        If CurrentUser?.Preferences IsNot Nothing Then CurrentUser.Preferences.LogItems.LastImportPath = IO.Path.GetDirectoryName(openFileDialog.FileName)

        ' The suggested start is the first hour still needing an import. The user can change it in
        ' the date/time picker, which allows whole hours only.
        Dim importDate As Date = GetFirstHourThatNeedsImporting()
        If importDate = Date.MinValue Then importDate = Date.Today.AddHours(Now.Hour)
        If Not SelectDateTimeWindow.Show(Me, importDate, PlayoutStringResources.ImportAnEntireLogFileMenuText, "Select date/time",
                                         New SelectDateTimeWindow.SelectDateTimeWindowParams With {.TimeCanOnlySelectHours = True, .ShowSeconds = False}) Then Return

        ' AppCallback may be Nothing or may return no progress bar. The import still runs with a
        ' Nothing Progress, and only the display and release steps are skipped.
        Dim dockedProgressClass As ProgressClass = AppCallback?.RequestDockedProgressBar(Me, IAppCallback.RequestProgressBarStyleEnum.ShowNumbers)
        If dockedProgressClass IsNot Nothing Then
            dockedProgressClass.MultiLineCaption = PlayoutStringResources.ImportingEntireFileIntoLogEllipsisText
            AppCallback.DisplayDockedProgressBar(Me, dockedProgressClass)
        End If
        ' SpecificItems stays at -1, so every hour of the file is imported.
        Dim importLogSectionParams As New MyriadLog.ImportLogSectionParams With {
            .FileName = openFileDialog.FileName,
            .ImportDateUtc = importDate.ToUniversalTime,
            .SilentMode = False,
            .OverwriteExisting = False,
            .ClearPlays = True,
            .Progress = dockedProgressClass}
        ' OverwriteExisting False keeps hours already in the log, and ClearPlays True is passed so
        ' imported items carry no play history.
        Dim isImported As Boolean = Await CType(_Log, MyriadLog).ImportLogSectionAsync(importLogSectionParams)
        ' The docked bar is released before the jump, whether or not the import succeeded.
        If dockedProgressClass IsNot Nothing Then AppCallback.ReleaseDockedProgressBar(Me, dockedProgressClass)
        ' The jump uses the same UTC hour the import started at, so the view lands on the first
        ' imported hour.
        If isImported Then Await JumpToAsync(importLogSectionParams.ImportDateUtc)
    End Sub

    Public Property ScheduleAdvertsIntoLogCommand As DelegateCommand Implements IViewTileScheduledLog.ScheduleAdvertsIntoLogCommand
        Get
            Return _ScheduleAdvertsIntoLogCommand
        End Get
        Set
            _ScheduleAdvertsIntoLogCommand = Value
        End Set
    End Property

    ''' <summary>
    ''' Works out the first hour from which ads should be merged, then asks a ScheduleHours handler
    ''' to merge from that hour to the end of that day. The search skips start-of-hour rows that
    ''' carry the DontMoveAdverts flag.
    ''' </summary>
    Private Sub ExecuteScheduleAdverts()
        EnterMethod2(DebugMode.Verbose, "")
        If (RemoteMode = True) OrElse (TypeOf _Log IsNot MyriadLog) Then
            ExitMethod2(DebugMode.Verbose, "Cannot schedule/merge ads in RemoteMode")
            Return
        End If
        ' The lookup below needs a direct SQL connection, which only a full MyriadDatabase
        ' provides.
        If (TypeOf _MyriadDatabaseBasic IsNot MyriadDatabase) Then 'we can't merge ads from a remote DB or remote station
            ExitMethod2(DebugMode.Verbose, "Not a full MyriadDatabase connection")
            Return
        End If

        'find first hour
        Dim MaxSequenceBase As Integer = 0
        Dim StartSchedulingDate As Date = Date.Today.AddHours(Now.Hour)
        ' The highlit sequence only sets where the SQL search starts. StartSchedulingDate stays at
        ' the current hour unless the query finds a row.
        If (_VisibleLogViewItems IsNot Nothing) AndAlso (_VisibleLogViewItems.HighlitIndex >= 0) Then
            MaxSequenceBase = _VisibleLogViewItems.HighlitSequence.SequenceBase
        End If
        ' Without a highlight, the search starts from the current local hour's sequence base.
        If (MaxSequenceBase = 0) Then
            MaxSequenceBase = LogItemSequence.GetSequenceBaseFromUtcDateTime(StartSchedulingDate)
        End If

        Dim SourceLog As MyriadLog = DirectCast(_Log, MyriadLog)

        'get a list of unmerged ad breaks
        Try
            Using ConnectionDb As SqlConnection = DirectCast(_MyriadDatabaseBasic, MyriadDatabase).GetNewDbConnection(False)
                Try
                    Dim SqlReadNext As String = "SELECT TOP 1 SequenceBase FROM [" + SourceLog.TableName + "] WHERE " +
                        "ItemType=@ItemType AND (ItemFlags & @ItemFlags)=0 " +
                        "AND [SequenceBase]>=@StartSequenceBase ORDER by SequenceBase ASC"

                    Using SqlCommand As New SqlCommand(SqlReadNext, ConnectionDb)
                        SqlCommand.Parameters.Add("@ItemType", SqlDbType.Int).Value = MyriadItemTypes.StartOfHour
                        ' Same pattern as the import query, but with the DontMoveAdverts bit:
                        ' hours whose start-of-hour row has that bit set are passed over.
                        SqlCommand.Parameters.Add("@ItemFlags", SqlDbType.Int).Value = LogItemFlagsEnum.DontMoveAdverts
                        SqlCommand.Parameters.Add("@StartSequenceBase", SqlDbType.Int).Value = MaxSequenceBase

                        Using SqlReader As SqlDataReader = SqlCommand.ExecuteReader
                            ' Only a found row moves the start date. With no row or an error,
                            ' scheduling starts from the current hour.
                            If SqlReader.Read = True Then
                                MaxSequenceBase = DatabaseMethods.SafeItem(SqlReader, "SequenceBase", MaxSequenceBase)
                                StartSchedulingDate = LogItemSequence.GetUtcDateTimeFromSequenceBase(MaxSequenceBase).ToLocalTime
                            End If
                        End Using 'SqlReader
                    End Using 'SqlCommand
                Catch ex As Exception
                    ReportError(PlayoutStringResources.ReadingFirstHourInDatabaseThatNeedsAdvertLogsMergingText, ex, False)
                End Try
            End Using 'ConnectionDB
        Catch ex As Exception
            'assume database is invalid 
            ReportError(PlayoutStringResources.CouldNotOpenConnectionToDatabaseToFindFirstHourThatNeedsAdvertsMergingText, ex, False)
        End Try

        'schedule next hour - note that SequenceBase already points to next hour (hopefully)
        Dim EndSchedulingDate As DateTime = StartSchedulingDate.Date.Add(New TimeSpan(23, 59, 59)) 'end of the day without time - will be trimmed in scheduler
        ' The end is 23:59:59 on the start's day. For example, a start at 14:00 merges 14:00 to
        ' 23:59:59 local, and both ends are sent in UTC. Trimming is left to the scheduler.
        RaiseEvent ScheduleHours(Me, New IViewTileScheduledLog.ScheduleHoursEventArgs( _
            ScheduleLogViewModeEnum.MergeHour, MyriadDatabase, StationId, _
            New Date?(StartSchedulingDate.ToUniversalTime), New Date?(EndSchedulingDate.ToUniversalTime)))
        SourceLog = Nothing
        ExitMethod2(DebugMode.Verbose, "Success")
    End Sub

    Public Property RemoveAdvertsFromLogCommand As DelegateCommand Implements IViewTileScheduledLog.RemoveAdvertsFromLogCommand
        Get
            Return _RemoveAdvertsFromLogCommand
        End Get
        Set
            _RemoveAdvertsFromLogCommand = Value
        End Set
    End Property

    ''' <summary>
    ''' The same rule as CanExecuteImportIntoLog, but the user is read from
    ''' MyriadDatabase.CurrentUser, not _CurrentUser.
    ''' </summary>
    Private Function CanExecuteMergeRemoveAdverts() As Boolean
        If RemoteMode = True Then Return False
        If MyriadDatabase?.CurrentUser Is Nothing Then Return False
        If (MyriadDatabase.CurrentUser IsNot Nothing) AndAlso (MyriadDatabase.CurrentUser.MyriadPermissions.Log.CanMassEditLog = False) Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Removes the adverts from the unplayed breaks, from the highlit hour (or the current one) to
    ''' the end of that day, by raising ScheduleHours in RemoveAdverts mode, as the merge does.
    ''' </summary>
    Private Sub ExecuteRemoveAdverts()
        If (RemoteMode = True) OrElse (TypeOf _Log IsNot MyriadLog) OrElse (TypeOf _MyriadDatabaseBasic IsNot MyriadDatabase) Then Return
        ' The default start is the current local hour, for example 14:00 at 14:37.
        Dim startDate As Date = Date.Today.AddHours(Now.Hour)
        If (_VisibleLogViewItems?.HighlitItem IsNot Nothing) AndAlso (_VisibleLogViewItems.HighlitIndex >= 0) Then
            ' The highlit item's sequence time is cut back to its hour, so 14:37 becomes 14:00 on
            ' the same date.
            Dim highlitHour As Date = CType(_VisibleLogViewItems.HighlitItem, LogItemViewModel).LogItem.SequenceBaseDateTimeUtc.ToLocalTime
            startDate = highlitHour.Date.AddHours(highlitHour.Hour)
        End If
        Dim endDate As Date = startDate.Date.Add(New TimeSpan(23, 59, 59))
        ' The range runs from the start hour to 23:59:59 that day, converted to UTC, with the same
        ' event and arguments shape as the merge but in RemoveAdverts mode.
        RaiseEvent ScheduleHours(Me, New IViewTileScheduledLog.ScheduleHoursEventArgs(
            ScheduleLogViewModeEnum.RemoveAdverts, MyriadDatabase, StationId,
            New Date?(startDate.ToUniversalTime), New Date?(endDate.ToUniversalTime)))
    End Sub

    Public Property MixdownHourToFileCommand As DelegateCommand Implements IViewTileScheduledLog.MixdownHourToFileCommand
        Get
            Return _MixdownHourToFileCommand
        End Get
        Set
            _MixdownHourToFileCommand = Value
        End Set
    End Property

    Public Property MixdownHourToMediaItemCommand As DelegateCommand Implements IViewTileScheduledLog.MixdownHourToMediaItemCommand
        Get
            Return _MixdownHourToMediaItemCommand
        End Get
        Set
            _MixdownHourToMediaItemCommand = Value
        End Set
    End Property

    Public Property ExportHourToFileCommand As DelegateCommand Implements IViewTileScheduledLog.ExportHourToFileCommand
        Get
            Return _ExportHourToFileCommand
        End Get
        Set
            _ExportHourToFileCommand = Value
        End Set
    End Property

    ''' <summary>
    ''' Needs a highlit item with a non-zero HighlitReference. CanMixdownHour,
    ''' CanSendToStationExport and the copy and replicate checks build on the same test.
    ''' </summary>
    Private Function CanExportHourToFile() As Boolean
        If _VisibleLogViewItems?.HighlitItem Is Nothing Then Return False
        If _VisibleLogViewItems.HighlitReference = 0 Then Return False
        Return True
    End Function

    ''' <summary>
    ''' A mixdown also needs the log to be a MyriadLog, on top of the export rule.
    ''' </summary>
    Private Function CanMixdownHour() As Boolean
        Return TypeOf _Log Is MyriadLog AndAlso CanExportHourToFile()
    End Function

    ''' <summary>
    ''' The whole hour of the highlit item, read from the log.
    ''' </summary>
    Private Function ReadHighlitHourItems() As LogItems
        ' Returns Nothing when there is no highlit item or no log, so callers get Nothing and not
        ' an empty list.
        Dim highlitItem As LogItem = _VisibleLogViewItems?.HighlitItem?.LogItem
        If highlitItem Is Nothing OrElse _Log Is Nothing Then Return Nothing
        ' The range runs from the hour-start index of the highlit sequence base to its last index,
        ' so any item in the hour yields the whole hour with all additional info.
        Return _Log.ReadItems(MyriadLog.GetSequencesHourStartIndex(highlitItem.SequenceBase),
            MyriadLog.GetSequencesLastIndex(highlitItem.SequenceBase), LogItemAdditionalInfoEnum.All, "", False)
    End Function

    Private Async Sub ExecuteMixdownHourToFile()
        Dim audioFormat As New AudioFormat
        ' The chooser starts on WAV and offers the lossless, PCM and lossy sections. Closing it
        ' without choosing ends the command before the log is read.
        If Not MultimediaUIMethods.ShowFormatChooser(audioFormat, AudioFormat.FormatTypeEnum.Wav, AudioFormat.FormatChooserSectionEnum.LoseLessSection Or AudioFormat.FormatChooserSectionEnum.PcmSection Or AudioFormat.FormatChooserSectionEnum.LossySection) Then Return
        ' An empty file name is passed here, unlike SendToHindenburgAsync, which passes a full
        ' session path.
        Await MixdownLogItemsToFileAsync(ReadHighlitHourItems(), "", audioFormat)
    End Sub

    Private Async Sub ExecuteMixdownHourToMediaItem()
        Await MixdownToMediaItemAsync(ReadHighlitHourItems())
    End Sub

    Private Async Sub ExecuteExportHourToFile()
        Await ExportLogItemsToFileAsync(ReadHighlitHourItems(), "", ScheduledLogFile.SaveLogFileTypeEnum.Default)
    End Sub

    ''' <summary>
    ''' With the Hindenburg features on: the highlit hour is mixed into the media library's Sessions
    ''' folder, where Hindenburg keeps its edits, and opened in the audio editor found here.
    ''' </summary>
    Private Function CanSendToHindenburg() As Boolean
        ' All three must hold: the feature is switched on in SharedSettings, a media folder is
        ' set, and the hour can be mixed down. Nothing along the null-conditional chain makes the
        ' result False.
        Return SharedSettings?.MediaEditing?.EnableHindenburgFeatures = True AndAlso SharedSettings.FileLocations?.Media > "" AndAlso CanMixdownHour()
    End Function

    Private Async Sub SendToHindenburgAsync()
        ' The check is repeated because the method can run after state changed; a database without
        ' settings has no primary format to mix from.
        If Not CanSendToHindenburg() OrElse MyriadDatabase?.DatabaseSettings Is Nothing Then Return
        Dim items As LogItems = ReadHighlitHourItems()
        ' An empty hour has no first item to name the session file after, so it stops here.
        If items Is Nothing OrElse items.Count = 0 Then Return
        Dim mixdownFormat As AudioFormat = MyriadDatabase.DatabaseSettings.Media.PrimaryAudioFormat.GetCopy
        ' Other settings of the primary format are kept, while the type is forced to linear-PCM
        ' WAV for the editor.
        mixdownFormat.FormatType = AudioFormat.FormatTypeEnum.Wav
        mixdownFormat.WavFormatTag = AudioFormat.WavFormatTagsEnum.LinearPCM
        ' The file goes in Sessions under the media folder, named from the station and the first
        ' item's local time. For example, an hour starting at 14:00 ends in "14-00.wav". A missing
        ' station name leaves a leading space, which Trim removes.
        Dim sessionFileName As String = IO.Path.Combine(SharedSettings.FileLocations.Media, "Sessions", $"{StationInfo?.StationName} {items.First.SequenceBaseDateTimeUtc.ToLocalTime():yyyy-MM-dd HH-mm}.wav".Trim())
        ' The returned name is used, not sessionFileName, and an empty result is treated as a
        ' failed mixdown.
        Dim fileName As String = Await MixdownLogItemsToFileAsync(items, sessionFileName, mixdownFormat)
        Dim editorFileName As String = MediaEditorSettings.FindAudioEditor()
        ' The editor opens only if both the mixdown and the editor lookup gave a path. The quotes
        ' keep a path with spaces as one argument.
        If fileName > "" AndAlso editorFileName > "" Then Process.Start(editorFileName, $"""{fileName}""")
    End Sub

    ''' <summary> list of stations that Log Hour can be sent to via Export Works </summary>
    Public Property StationExports As List(Of IStationExportSettings) Implements IViewTileScheduledLog.StationExports
        Get
            Return _StationExports
        End Get
        Set
            ' List(Of T) does not override Equals, so this is a reference check. Setting the same
            ' list instance again does nothing, while a new list with equal contents still raises
            ' the notifications.
            If _StationExports IsNot Nothing AndAlso (_StationExports.Equals(Value) = True) Then Return
            _StationExports = Value
            ' SingleStationExport, HasStationExports and HasMultipleStationExports are derived
            ' from the list, so their bindings are refreshed along with it.
            NotifyPropertyChanged("StationExports")
            NotifyPropertyChanged("SingleStationExport")
            NotifyPropertyChanged("HasStationExports")
            NotifyPropertyChanged("HasMultipleStationExports")
            ' Availability of the send command depends on the list, so its CanExecute is raised
            ' again.
            SendToStationExportCommand.RaiseCanExecuteChanged()
        End Set
    End Property

    ''' <summary>
    ''' Returns an export only when exactly one is configured. With none or two or more it returns
    ''' Nothing, and HasMultipleStationExports covers the latter case.
    ''' </summary>
    Public ReadOnly Property SingleStationExport As IStationExportSettings
        Get
            If (_StationExports Is Nothing) OrElse (_StationExports.Count <> 1) Then Return Nothing
            Return _StationExports.FirstOrDefault
        End Get
    End Property

    ''' <summary> boolean property if there are 1 or more StationExport settings </summary>
    Public ReadOnly Property HasStationExports As Boolean
        Get
            Return (_StationExports IsNot Nothing) AndAlso (_StationExports.Count > 0)
        End Get
    End Property

    ''' <summary>
    ''' True only for two or more exports. Together with SingleStationExport this separates the
    ''' single-target and multi-target cases.
    ''' </summary>
    Public ReadOnly Property HasMultipleStationExports As Boolean
        Get
            Return (_StationExports IsNot Nothing) AndAlso (_StationExports.Count > 1)
        End Get
    End Property

    Public Overloads ReadOnly Property SendToStationExportCommand As DelegateCommand(Of IStationExportSettings) Implements IViewTileScheduledLog.SendToStationExportCommand
    ''' <summary>
    ''' Sending needs a chosen export, a local MyriadDatabase and a highlit hour that
    ''' CanExportHourToFile accepts.
    ''' </summary>
    Private Function CanSendToStationExport(ByVal Settings As StationExportSettingsBase) As Boolean
        If (Settings Is Nothing) Then Return False
        If TypeOf _MyriadDatabaseBasic IsNot MyriadDatabase Then Return False 'we can't export from a remote DB or remote station
        If _VisibleLogViewItems?.HighlitItem Is Nothing Then Return False

        Return CanExportHourToFile()
    End Function

    Public Property ReplicateToRemoteCommand As DelegateCommand Implements IViewTileReplication.ReplicateToRemoteCommand
        Get
            Return _ReplicateToRemoteCommand
        End Get
        Set
            _ReplicateToRemoteCommand = Value
        End Set
    End Property

    Private Sub ReplicateToRemote()

        ' The caller type is worked out from the current call stack and sent with the display mode
        ' as properties of the metrics event.
        Dim callerType As DelegateCommandCallerTypeEnum = DbCoreUIShared.GetDelegateCommandCallerType(New StackTrace())
        Dim properties As Dictionary(Of String, String) = New Dictionary(Of String, String) From {
            {"callerType", callerType.ToString()},
            {"advancedLogDisplayMode", Me.AdvancedLogDisplayMode.ToString()}}
        CType(Me.MetricsWatcher, ObjectWatcher).TrackEvent("ReplicateToRemote", properties, Nothing)

        'copy current row selected in CurrentSequence to other MyriadDatabase
        Dim SourceLogItem As LogItemViewModel = _VisibleLogViewItems?.HighlitItem
        If SourceLogItem Is Nothing Then Return 'no row selected

        ' The whole hour around the highlit item is read, as in ReadHighlitHourItems, so
        ' replication works on a full hour and not one row.
        Dim SourceLogItems As LogItems = _Log.ReadItems(MyriadLog.GetSequencesHourStartIndex(SourceLogItem.LogItem.SequenceBase), _
            MyriadLog.GetSequencesLastIndex(SourceLogItem.LogItem.SequenceBase), LogItemAdditionalInfoEnum.All, "", False)

        'raise replicate item event
        Dim args As New IViewTileReplication.ReplicateItemEventArgs(SourceLogItems) With
                {.Direction = ReplicationDirectionEnum.Export}
        ' Replication itself is left to ReplicateItem handlers; Export marks the items as going
        ' out to the remote side.
        RaiseEvent ReplicateItem(Me, args)
    End Sub

    Private Function CanExecuteReplicateToRemote() As Boolean
        If _VisibleLogViewItems?.HighlitItem Is Nothing Then Return False
        If _VisibleLogViewItems.HighlitReference = 0 Then Return False
        ' With the null-conditional chain, a missing user or permission set gives Nothing instead
        ' of False. Only an explicit CanSyncWrite of False blocks the command.
        If _CurrentUser?.MyriadPermissions?.General?.CanSyncWrite = False Then Return False
        Return True
    End Function

    ''' <summary> Command fired to copy an hour of log items to another station / hour </summary>
    Public Property CopyHourCommand As DelegateCommand Implements IViewTileScheduledLog.CopyHourCommand
        Get
            Return _CopyHourCommand
        End Get
        Set
            _CopyHourCommand = Value
        End Set
    End Property

    Private Function CanCopyHour() As Boolean
        If _VisibleLogViewItems?.HighlitItem Is Nothing Then Return False
        If _VisibleLogViewItems.HighlitReference = 0 Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Copies the highlit hour of this station's log into an hour the user picks, in the log of a
    ''' chosen station. SourceLog holds that destination log. The steps are station, hour,
    ''' permission and clash checks, the advert question, then the copy.
    ''' </summary>
    Private Sub CopyHour()
        Dim SourceLog As MyriadLog = Nothing
        Dim parentWindow As Window = HelperWpf.FindParent(Of Window)(Me)

        ' The station picker is shown only when the database knows of stations, with this station
        ' preselected and child stations listed. Cancelling ends the copy.
        If MyriadDatabase.Stations.Keys.Count > 0 Then

            'this is the window to select which destination station log to copy the LogHour to
            Dim selectstationwindow As New GaldeLio.MyriadDatabaseCore6.UI.SelectStationWindow.SelectStationParams
            selectstationwindow.SelectedStationId = StationId
            selectstationwindow.ShowChildStations = True
            selectstationwindow.ShowOnAirInformation = True

            'create select station window for user to select destination station
            Dim SelectStationDlg As New SelectStationWindow(MyriadDatabase, New Global.GaldeLio.MyriadDatabaseCore6.StationInfo.StationTypeEnum?(Nothing), selectstationwindow) With
                {.Owner = parentWindow}

            'Note that this is a synchronous/modal method. It returns when window is closed.
            If (SelectStationDlg.ShowDialog <> True) Then Return
            SourceLog = MyriadDatabase.GetSharedPlayoutLog(selectstationwindow.SelectedStationId, True)

        End If
        ' With no stations to choose from, the destination is this station's own log.
        If (SourceLog Is Nothing) Then
            SourceLog = MyriadDatabase.GetSharedPlayoutLog(StationId, True)
        End If

        'this is the window to select which Hour of the Destination Log to put the CopyHourLog
        Dim CopyHourDlg As New SelectDateTimeWindow With {
        .Owner = parentWindow,
        .DialogTitle = "Select Destination Hour",
        .SelectedDateTime = (CType(_VisibleLogViewItems.HighlitItem, LogItemViewModel)).EstimatedStartDateTime.AddHours(1)}

        'Note that this is a synchronous/modal method. It returns when window is closed.
        If CopyHourDlg.ShowDialog <> True Then Return
        ' The picker defaults to one hour after the highlit item's estimated start, and its chosen
        ' value is the destination hour.
        Dim DestStartDateTime As Date = CopyHourDlg.SelectedDateTime

        ' Permission is checked for the destination database, station and hour, not the source.
        If (CurrentUser.MyriadPermissions.CanUserEditStationHour(SourceLog.MyriadDatabase.DatabaseName, SourceLog.StationId, DestStartDateTime) = False) Then
            MessageBox.Show(parentWindow, String.Format(PlayoutStringResources.YouDoNotHavePermissionToEditLogHour0InStation1Text, DestStartDateTime, SourceLog.StationInfo.StationName), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Return
        End If
        ' An existing start-of-hour in the destination hour stops the copy, so an existing hour is
        ' never merged into or replaced.
        If SourceLog.ReadHourStartItem(DestStartDateTime, True) IsNot Nothing Then
            'OK not to copy hour
            MessageBox.Show(parentWindow, String.Format(PlayoutStringResources.ThisLogHourAlreadyExistsInDestinationStation0Text, SourceLog.StationInfo.StationName), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Return
        End If

        'prompt user to see if we should replace ad-breaks with empty ad-breaks
        Dim result As MessageBoxResult = MessageBox.Show(PlayoutStringResources.DoYouWantToRemoveAllAdvertsFromAdvertBreaksInDestinationHourQuestionText, GetApplicationTitle(), MessageBoxButton.YesNoCancel, MessageBoxImage.Question)
        ' Yes copies with emptied ad breaks and No keeps the adverts. Cancel, checked next, ends
        ' the copy.
        Dim ResetAdvertBreaks As Boolean = (result = MessageBoxResult.Yes)
        If result = MessageBoxResult.Cancel Then Return

        ' The source hour is the highlit item's estimated start rounded down to the hour, in UTC.
        ' For example, 14:37 local becomes the 14:00 hour. The wait cursor covers the copy and is
        ' cleared on every exit from this block, including the failure return.
        Using New WaitCursor
            'Now we can copy hour
            Dim CopyLogHourParams = New CopyLogHourParams With {
            .ResetAdvertBreaks = ResetAdvertBreaks,
            .DestStartUtc = DestStartDateTime.ToUniversalTime,
            .SourceStartUtc = ModGeneral.RoundDownToHour(CType(_VisibleLogViewItems.HighlitItem, LogItemViewModel).EstimatedStartDateTime.ToUniversalTime),
            .CurrentUser = CurrentUser,
            .DirectoryDatabase = DirectoryDatabase}
            ' The first log is this station's, where the hour is read; the second is the
            ' destination chosen above.
            Dim Result2 As BooleanResult = DbCoreShared.CopyLogHour(MyriadDatabase.GetSharedPlayoutLog(StationId, True), SourceLog, CopyLogHourParams)

            ' On failure the error is reported against the parent window and the success message
            ' is not shown.
            If Result2.Result = False Then
                ReportError(parentWindow, PlayoutStringResources.CopyingHourText, Result2.FailOrExceptionMessage(), False)
                Return
            End If
            MessageBox.Show(PlayoutStringResources.LogHourHasBeenCopiedToDestinationHourText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Information)
        End Using

    End Sub

    Public Property ReplicateFromRemoteCommand As DelegateCommand Implements IViewTileReplication.ReplicateFromRemoteCommand
        Get
            Return _ReplicateFromRemoteCommand
        End Get
        Set
            _ReplicateFromRemoteCommand = Value
        End Set
    End Property

    ''' <summary>
    ''' Replicates only the highlit item, not its hour, with the Import direction; the metrics event
    ''' is recorded first, as in ReplicateToRemote.
    ''' </summary>
    Private Sub ReplicateFromRemote()
        Dim callerType As DelegateCommandCallerTypeEnum = DbCoreUIShared.GetDelegateCommandCallerType(New StackTrace())
        Dim properties As Dictionary(Of String, String) = New Dictionary(Of String, String) From {
            {"callerType", callerType.ToString()},
            {"advancedLogDisplayMode", Me.AdvancedLogDisplayMode.ToString()}}
        CType(Me.MetricsWatcher, ObjectWatcher).TrackEvent("ReplicateFromRemote", properties, Nothing)

        'copy current row selected in CurrentSequence to other MyriadDatabase
        Dim SourceLogItem As LogItem = _VisibleLogViewItems?.HighlitItem?.LogItem

        If SourceLogItem Is Nothing Then
            Return 'no row selected
        End If

        ' Looks in the current-sequence display items for the same SequenceBase and SequenceIndex
        ' pair, so the displayed instance is sent when there is one.
        Dim CurRow As LogItem = _CurrentSequenceLogDisplayItems.Where(Function(displayItem As LogItem) _
                    (displayItem.SequenceBase = SourceLogItem.SequenceBase) And (displayItem.SequenceIndex = SourceLogItem.SequenceIndex)).FirstOrDefault

        'if current item is not visible in local log, then ignore partial sequence checks and replicate exact sequence
        If CurRow Is Nothing Then CurRow = SourceLogItem

        'raise replicate item event
        Dim args As New IViewTileReplication.ReplicateItemEventArgs((New LogItem() {CurRow}).ToList) With {.Direction = ReplicationDirectionEnum.Import}
        ' ReplicateItem handlers receive a one-item list, and Import marks it as coming from the
        ' remote side.
        RaiseEvent ReplicateItem(Me, args)
    End Sub
#End Region

End Class
