' Imports a batch of candidate source files into the media database or copies them into a folder,
' one source file at a time. The list is narrowed by FilterNewFiles and CheckImportAllowed. Each
' remaining file is then given a media id from its filename, an external-reference lookup or the
' group's ranges, downloaded through _Source and wrapped as ImportItems; a CSV manifest instead
' yields one item per valid row. Items go to CheckFileAgainstMediaIdAsync or are copied into the
' expanded destination folder, and each item's post-import action runs only after it succeeds. The
' source file's own post-import action and _succeededInConstrainedTime are set only when every
' step for that file succeeded, and cancelling _cts ends the whole batch.
Option Explicit On

Imports System.IO
Imports GaldeLio.Common6
Imports GaldeLio.Common6.IoHelper
Imports GaldeLio.Common6.MessagingHelper
Imports GaldeLio.Common6.GoogleHelper
Imports GaldeLio.Common6.FtpHelper
Imports GaldeLio.Common6.ValidationHelper
Imports GaldeLio.Common6.MailHelper
Imports GaldeLio.Common6.TimeDateHelper
Imports GaldeLio.Common6.FileSystemHelper
Imports GaldeLio.Common6.MyriadDowHelper
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.Common6.StringHelper
Imports GaldeLio.Common6.MyriadMessagingHelper
Imports GaldeLio.Common6.HardCoreClientHelper
Imports GaldeLio.Common6.BackupHelper
Imports System.Data.SqlClient
Imports GaldeLio.Common6.CollectionsHelper
Imports GaldeLio.Common6.StreamHelper
Imports FluentFTP
Imports Facebook
Imports GaldeLio.Common6.SystemHelper
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports GaldeLio.Common6.ExcelHelper
Imports GaldeLio.Localisation
Imports System.Threading.Tasks
Imports CsvHelper
Imports CsvHelper.Configuration
Imports System.Globalization
Imports GaldeLio.MyriadPublicData
Imports GaldeLio.IlmClient
Imports System.Text.RegularExpressions

Namespace ImporterGroups
Partial Public Class ImporterGroup
    Implements IDisposable
    Implements ComponentModel.INotifyPropertyChanged
    Implements IProgress(Of FtpProgress)
    Implements IProgress(Of Single)

    ''' <summary>
    ''' Each file is handled on its own: Continue For drops only the current file, while Exit For,
    ''' used on cancellation or a missing CSV download, abandons every remaining file in the batch.
    ''' LastSuccessfulImportMediaId is only read here, to continue id sequences from the previous
    ''' import.
    ''' </summary>
    Private Async Function ProcessNewFilesAsync(fileList As IEnumerable(Of FileInformation)) As Task
        Dim databaseMedia As MyriadMedia
        Dim filterFiles As Boolean
        Dim transferFiles As Boolean
        Dim filterHttp As Boolean
        Dim filterPodcast As Boolean
        Dim filterDropbox As Boolean
        Dim filterOnedrive As Boolean

        databaseMedia = _MyriadDatabase.Media
        ' All six flags come from the single SourceType value, so at most one of them is true.
        ' With any other source type none is set, and the download branch below then adds no item
        ' for the file.
        filterFiles = Settings.SourceType = GroupSettings.SourceTypeEnum.Files
        transferFiles = Settings.SourceType = GroupSettings.SourceTypeEnum.FTP
        filterHttp = Settings.SourceType = GroupSettings.SourceTypeEnum.HTTP
        filterPodcast = Settings.SourceType = GroupSettings.SourceTypeEnum.Podcast
        filterDropbox = Settings.SourceType = GroupSettings.SourceTypeEnum.Dropbox
        filterOnedrive = Settings.SourceType = GroupSettings.SourceTypeEnum.OneDrive

        ' The filtered result replaces the parameter, so the later search for files named in a CSV
        ' manifest looks only in this filtered set.
        fileList = FilterNewFiles(fileList)


        ' Count is converted to Boolean, so any non-zero count counts as true; an empty list does
        ' nothing at all.
        If fileList.Count Then

            With Settings
                ' The query is lazy, so CheckImportAllowed runs for each file as the loop reaches
                ' it. Files it rejects are skipped here without any further message.
                For Each File As FileInformation In (From ff In fileList
                                                     Where CheckImportAllowed(ff))

                    ' The post-import action decides how "not yet imported" is known. If imported
                    ' files get deleted, a file that is still present cannot have been imported
                    ' yet.
                    If .PostImportAction = GroupSettings.PostImportActionEnum.DeleteFile Then

                        'Ok to import
                        BRDebug.Append("CheckForNewFilesToImportAsync:Ok to Import Transport File: File has not been deleted, so can't have been imported already")
                    ' With no post-import action on a Files source, the Archive attribute is the
                    ' marker, and a file whose attribute is cleared is skipped. Every other
                    ' combination of action and source goes ahead without a check.
                    ElseIf .PostImportAction = GroupSettings.PostImportActionEnum.None AndAlso filterFiles Then
                        'Check archive bit
                        Try
                            ' The bitwise And is non-zero only when Archive is set. If reading the
                            ' attributes throws, the empty Catch lets the file go on to import.
                            If My.Computer.FileSystem.GetFileInfo(File.AbsoluteOriginalPath).Attributes And FileAttributes.Archive Then
                                BRDebug.Append("CheckForNewFilesToImportAsync:Ok to Import Transport File: File Archive attribute Is Set")
                            Else
                                Continue For
                            End If
                        Catch ex As Exception
                        End Try

                    End If


                    ' Zero means no id has been chosen yet. A negative value from
                    ' ResolveMediaIdFromFilename means an error was already reported for this
                    ' file.
                    Dim specificMediaId As Integer = 0

                    ' Holds the items to import for this one source file: a single item for a
                    ' direct download, or one item per accepted row of a CSV manifest.
                    Dim overrideMediaItems As New List(Of ImportItem)

                    ' Used only for directory destinations, where it is replaced by the expanded
                    ' path below.
                    Dim destinationFolder = .FileDestinationPath

                    If .DestinationIsMediaItemType Then
                        ' Ids are read from filenames only in FilesStartingWithMediaId mode with a
                        ' source other than HTTP or Podcast. Otherwise specificMediaId stays 0 and
                        ' an id is allocated further down.
                        If filterHttp OrElse filterPodcast OrElse
                                    .SourceFileSelectionType <> GroupSettings.SourceFileSelectionTypeEnum.FilesStartingWithMediaId Then
                            'Just get an id from the ranges
                        Else
                            'Check filename against media id
                            specificMediaId = ResolveMediaIdFromFilename(File.AbsoluteOriginalPath)
                            If specificMediaId < 0 Then
                                'precheck has already reported an error
                                Continue For
                            ' In specific-id mode the filename id must match the configured id.
                            ' For example, a filename resolving to 1201 when the group is set to
                            ' 1200 is logged and skipped.
                            ElseIf .DestinationMediaRangeType = GroupSettings.DestinationMediaRangeTypeEnum.SpecificMediaId Then
                                If Not specificMediaId.Equals(.SpecificMediaId) Then
                                    BRDebug.Append($"filename '{File}' does not start with specific Media Id:" & .SpecificMediaId)
                                    AddToLog(String.Format(My.Resources.ImporterGroupResources.CouldntFindSpecificMediaId0AtStartOfFilename1Text, .SpecificMediaId, File))
                                    Continue For
                                End If
                            ElseIf Not specificMediaId.IsInRange(.SpecificMediaRangeStartId, .SpecificMediaRangeEndId) Then
                                ' This branch is reached for every range type other than a
                                ' specific id, including database ranges, so the group's own start
                                ' and end bounds still limit filename ids.
                                BRDebug.Append($"Couldn't find a valid media Id at the start of the filename '{File}'")
                                Continue For
                            End If
                        End If

                        ' Allocation runs only when the filename supplied no id.
                        If specificMediaId = 0 Then
                            Select Case .DestinationMediaRangeType
                                Case GroupSettings.DestinationMediaRangeTypeEnum.SpecificMediaId
                                    'Note destination of Media Id
                                    BRDebug.Append("ImporterGroup is set to specific ID:" & .SpecificMediaId)
                                    specificMediaId = .SpecificMediaId
                                Case GroupSettings.DestinationMediaRangeTypeEnum.UseDatabaseRanges,
                                 GroupSettings.DestinationMediaRangeTypeEnum.SpecificMediaRange
                                    ' Looking up the external reference lets a file overwrite the
                                    ' item that was imported earlier under the same reference.
                                    ' This happens only when the check is enabled and a reference
                                    ' can be built, from the override template or from the file
                                    ' title.
                                    If .OverwriteCheckByExtRef AndAlso
                                              (.UseOverrideExternalReference OrElse
                                         _MyriadDatabase.DatabaseSettings.Media.ImportSetExtRefToFileTitle) Then

                                        '=========================================================
                                        Dim extRef As String = Nothing
                                        If .UseOverrideExternalReference Then
                                            ' The reference is built from the group's override
                                            ' template for this source path.
                                            extRef = ProcessOverridesString(.OverrideExternalReference, File.AbsoluteOriginalPath, 0)
                                        Else
                                            ' Without a template the file title is the reference,
                                            ' e.g. "C:\In\Jingle 5.wav" gives "Jingle 5".
                                            extRef = Path.GetFileNameWithoutExtension(File.AbsoluteOriginalPath)
                                        End If


                                        ' In VB a string comparison treats Nothing as empty, so
                                        ' this is true only for a non-empty reference; otherwise
                                        ' the lookup is skipped.
                                        If extRef > "" Then

                                            Dim ids = Await _MyriadDatabase.Media.ReadMediaIdsByExternalReferenceAsync(extRef, Nothing, True)

                                            ' FirstOrDefault gives 0 when nothing matches, which
                                            ' leaves allocation to the range logic below. When
                                            ' several items share the reference, the first id
                                            ' returned is used.
                                            specificMediaId = ids.FirstOrDefault

                                            ' In specific-range mode a matching item outside the
                                            ' group's range is refused rather than overwritten. In
                                            ' database-ranges mode any matched id is accepted.
                                            If specificMediaId > 0 AndAlso
                                                .DestinationMediaRangeType = GroupSettings.DestinationMediaRangeTypeEnum.SpecificMediaRange AndAlso
                                            Not ModGeneral.IsInRange(specificMediaId, .SpecificMediaRangeStartId, .SpecificMediaRangeEndId) Then
                                                AddToLog(String.Format(My.Resources.ImporterGroupResources.CannotOverwriteExistingMediaItem0ResolvedByExtRefLookupWithFile1MediaIdNotInAllowedRangeText, specificMediaId, File))
                                                Continue For
                                            End If


                                        End If
                                    End If
                                    ' Still no id after the lookup, so one is taken from the
                                    ' ranges.
                                    If specificMediaId = 0 Then
                                        Dim MediaRanges As List(Of MediaRange)

                                        ' Without permission to overwrite, only a free id is
                                        ' acceptable; a zero result is treated as failure below.
                                        If Not .OverwriteDestination Then
                                            'Using ranges to allocate Media Ids - we are not allowed to overwrite so just get an id from the ranges.
                                            If .DestinationMediaRangeType = GroupSettings.DestinationMediaRangeTypeEnum.UseDatabaseRanges Then
                                                specificMediaId = databaseMedia.FindFirstAvailableIdByItemType(CType(.DestinationMediaItemType, MyriadItemTypes), False, False, False)
                                            Else
                                                'Single specified range
                                                'This COULD be part of a defined range outside this group, so check and limit
                                                specificMediaId = databaseMedia.ReadFirstAvailableId(.SpecificMediaRangeStartId, True)
                                                ' The result is accepted only up to the end of the
                                                ' range. With range 500–599, for example, a result
                                                ' of 600 becomes 0 and the file is skipped.
                                                If specificMediaId > .SpecificMediaRangeEndId Then
                                                    specificMediaId = 0
                                                End If
                                            End If

                                            If specificMediaId = 0 Then
                                                BRDebug.Append("Failed to find available media Id, not allowed to overwrite/erase")
                                                Continue For
                                            End If
                                        ' With overwrite allowed and database ranges, ids follow
                                        ' the order of the source files, continuing after the last
                                        ' successful import where possible.
                                        ElseIf .DestinationMediaRangeType = GroupSettings.DestinationMediaRangeTypeEnum.UseDatabaseRanges Then
                                            'Overwrite enabled, so try to maintain
                                            'the same sequence of IDs as the order of the source files
                                            MediaRanges = databaseMedia.ReadMediaRanges(CType(.DestinationMediaItemType, MyriadItemTypes))

                                            ' Without any range there is nowhere to put the item,
                                            ' so the file is skipped with a log entry.
                                            If MediaRanges Is Nothing OrElse MediaRanges.Count = 0 Then
                                                AddToLog(String.Format(My.Resources.ImporterGroupResources.NoRangesDefinedInDatabaseFor0ItemsText, .DestinationMediaItemType.ToString))
                                                BRDebug.Append($"No ranges defined for {.DestinationMediaItemType.ToString} items")
                                                Continue For
                                            Else

                                                ' A fresh free id is looked up only when no import
                                                ' has succeeded yet. Otherwise specificMediaId stays
                                                ' 0 so that the hunt below continues after
                                                ' LastSuccessfulImportMediaId.
                                                If LastSuccessfulImportMediaId = 0 Then
                                                    'Get first available ID
                                                    specificMediaId = databaseMedia.FindFirstAvailableIdByItemType(CType(.DestinationMediaItemType, MyriadItemTypes), False, False, False)
                                                    ' When no free id exists, the start of the first
                                                    ' range is used, and because overwriting is allowed,
                                                    ' whatever is stored there gets replaced.
                                                    If specificMediaId = 0 Then
                                                        'Haven't been able to reserve an Id - so just grab start of first range
                                                        'This is the best we can do
                                                        specificMediaId = MediaRanges.FirstOrDefault.StartId
                                                    End If
                                                End If
                                            End If

                                        Else
                                            'Overwrite enabled with a single specified range
                                            'add a virtual range object so we don't duplicate code.
                                            MediaRanges = New List(Of MediaRange) From {
                                            New MediaRange(.SpecificMediaRangeStartId, .SpecificMediaRangeEndId, CType(.DestinationMediaItemType, MediaItemTypes))
                                        }

                                            ' The single specified range is handled the same way:
                                            ' look for a free id only until a first import has
                                            ' succeeded.
                                            If LastSuccessfulImportMediaId = 0 Then
                                                'This COULD be part of a defined range outside this group
                                                'check and limit
                                                specificMediaId = databaseMedia.ReadFirstAvailableId(.SpecificMediaRangeStartId, True)

                                                ' A missing or out-of-range free id falls back to
                                                ' the range start. With range 500–599, a result of 0
                                                ' or 600 both give 500, which is then overwritten.
                                                If specificMediaId = 0 Or specificMediaId > .SpecificMediaRangeEndId Then
                                                    specificMediaId = .SpecificMediaRangeStartId
                                                End If
                                            End If
                                        End If


                                        'As this is a list of ranges, hunt for likely id in other ranges if no available spaces have been
                                        'explicitly reserved.
                                        If specificMediaId = 0 Then
                                            'we still need a Media Id, so
                                            'choose a media id before moving through the list
                                            Dim CurrentRange As MediaRange = Nothing

                                            ' The hunt starts from the id of the last successful
                                            ' import and tries to place this file directly after
                                            ' it.
                                            Dim NextIdInRange As Integer = LastSuccessfulImportMediaId
                                            If NextIdInRange > 0 Then
                                                'Find the range that holds the last successful import
                                                For Each range In MediaRanges
                                                    ' The first range in list order that contains the
                                                    ' last id becomes the current range.
                                                    If NextIdInRange.IsInRange(range.StartId, range.EndId) Then
                                                        'Got a media ID so use that range
                                                        CurrentRange = range
                                                        Exit For
                                                    End If
                                                Next

                                                ' A last id that lies in no range is treated as if
                                                ' there had been no previous import.
                                                If CurrentRange Is Nothing Then
                                                    NextIdInRange = 0
                                                End If
                                            End If

                                            'Try the id after the last successful import
                                            If NextIdInRange > 0 And CurrentRange IsNot Nothing Then
                                                BRDebug.Append($"'Hunting from {specificMediaId.ToString} to {CurrentRange.EndId}", DebugMode.Debug)
                                                ' The next sequential id is used while it stays in
                                                ' the same range. For example, with last id 1204 in
                                                ' range 1200–1299 this file gets 1205; after 1299,
                                                ' the value 1300 passes the end and the hunt moves
                                                ' on to other ranges.
                                                NextIdInRange += 1

                                                If NextIdInRange <= CurrentRange.EndId Then
                                                    specificMediaId = NextIdInRange
                                                    BRDebug.Append($"Found in same range as last reserved, result: {specificMediaId}", DebugMode.Debug)
                                                End If

                                            End If

                                            If specificMediaId <= 0 Then

                                                ' The start of the first other range, in list order,
                                                ' whose start does not exceed its end is taken.
                                                ' Availability is not checked, since overwriting is
                                                ' enabled on every path that reaches this hunt.
                                                For Each otherRange In MediaRanges
                                                    If otherRange IsNot CurrentRange Then
                                                        BRDebug.Append($"'Hunting in range {otherRange.StartId.ToString} to {otherRange.EndId.ToString}", DebugMode.Debug)

                                                        Dim NewId = otherRange.StartId
                                                        If NewId <= otherRange.EndId Then

                                                            specificMediaId = NewId
                                                            BRDebug.Append($"Found in range, result: {specificMediaId}", DebugMode.Debug)
                                                            Exit For
                                                        End If
                                                    End If
                                                Next
                                            End If

                                            ' As a last resort the start of the current range is
                                            ' used, or the start of the first range when no
                                            ' current range was found, as with the single virtual
                                            ' range.
                                            If specificMediaId <= 0 Then
                                                If CurrentRange Is Nothing Then CurrentRange = MediaRanges.FirstOrDefault

                                                specificMediaId = CurrentRange.StartId
                                            End If
                                        End If

                                        ' If the id is still 0 at this point, the file is skipped.
                                        If specificMediaId = 0 Then
                                            BRDebug.Append("Failed to find available media Id, even after range hunt")
                                            Continue For
                                        End If
                                    End If
                            End Select
                        End If
                    ' Directory paths are expanded in two passes, first environment variables and
                    ' then the database's own path variables.
                    ElseIf .DestinationIsDirectory Then
                        specificMediaId = 0
                        destinationFolder = Environment.ExpandEnvironmentVariables(.FileDestinationPath)
                        destinationFolder = _MyriadDatabase.FileLocations.ExpandPathVariables(destinationFolder)
                    End If

                    ' Tracks the whole source file. Any failure blocks the file's own post-import
                    ' action and the constrained-time success flag.
                    Dim successful As Boolean = True

                    ' CSV manifest mode depends on the group's configured extension being "CSV"
                    ' (ignoring case and surrounding spaces), not on the extension of this file.
                    If .DestinationIsMediaItemType AndAlso
                                        .SourceFilenameExtensions.Trim.ToUpper = "CSV" Then
                        ' Manifest rows carry their own ids, and database-ranges mode has no group
                        ' bounds to check those ids against, so the file is rejected.
                        If .DestinationMediaRangeType = GroupSettings.DestinationMediaRangeTypeEnum.UseDatabaseRanges Then
                            BRDebug.Append($"csv filename '{File}' not supported in Use Database Ranges mode")
                            AddToLog(String.Format(My.Resources.ImporterGroupResources.CannotImportCsvFilesEG0InUseDatabaseRangesModeText, File))
                            Continue For
                        End If

                        Try

                            ' The manifest itself has to be local before it can be parsed.
                            Await _Source.DownloadFileAsync(File, _cts.Token)

                            ' Exit For ends the whole batch, not just this file.
                            If _cts.IsCancellationRequested Then Exit For

                            ' If there is no local copy after the download, the rest of the batch
                            ' is abandoned too.
                            If Not System.IO.File.Exists(File.LocalPath) Then Exit For

                            Using reader As StreamReader = New StreamReader(File.LocalPath, System.Text.Encoding.Default)
                                ' Comma-delimited. A Nothing MissingFieldFound handler lets rows
                                ' with fewer columns load instead of throwing.
                                Dim config As CsvConfiguration =
                                    New CsvConfiguration(CultureInfo.InvariantCulture) With {.Delimiter = ",", .MissingFieldFound = Nothing}

                                ' Header names are matched exactly as written, so their case and
                                ' spacing must match the ImportItem property names.
                                config.PrepareHeaderForMatch = Function(x) x.Header

                                Using csv As CsvReader = New CsvReader(reader, config, False)
                                    'Discard header
                                    csv.Read()
                                    ' Read followed by ReadHeader takes the first row as the
                                    ' column names that map fields onto ImportItem properties.
                                    csv.ReadHeader()
                                    ' ToList reads every row before any of them is checked.
                                    Dim ImportItems = csv.GetRecords(Of ImportItem).ToList
                                    If ImportItems IsNot Nothing AndAlso ImportItems.Count > 0 Then
                                        'Check Media range where applicable of specification allows
                                        For Each csvItem In ImportItems

                                            'check media Id
                                            Select Case .DestinationMediaRangeType
                                                Case GroupSettings.DestinationMediaRangeTypeEnum.SpecificMediaId
                                                    ' Each row's id must equal the configured id. A
                                                    ' mismatching row is logged and skipped while the
                                                    ' remaining rows are still processed.
                                                    If Not (CInt(.SpecificMediaId).Equals(csvItem.MediaId)) Then
                                                        BRDebug.Append($"Media id  '{csvItem.MediaId} in csv file '{File}' does not match Media Id {.SpecificMediaId}")
                                                        AddToLog(String.Format(My.Resources.ImporterGroupResources.MediaId0InCsvFile1DoesNotMatchMediaId2Text, csvItem.MediaId, File, .SpecificMediaId))
                                                        Continue For
                                                    End If
                                                Case GroupSettings.DestinationMediaRangeTypeEnum.SpecificMediaRange
                                                    ' In specific-range mode, each row's id must lie
                                                    ' within the group's range.
                                                    If Not csvItem.MediaId.IsInRange(.SpecificMediaRangeStartId, .SpecificMediaRangeEndId) Then
                                                        BRDebug.Append($"Media id  '{csvItem.MediaId} in csv file '{File}' is not in media range {.SpecificMediaRangeStartId}-{.SpecificMediaRangeEndId}")
                                                        AddToLog(String.Format(My.Resources.ImporterGroupResources.MediaId0InCsvFile1NotInMediaRange2To3Text, csvItem.MediaId, File, .SpecificMediaRangeStartId, .SpecificMediaRangeEndId))
                                                        Continue For
                                                    End If
                                                Case Else
                                                    ' Any other range type accepts no rows.
                                                    Continue For
                                            End Select

                                            ' Rows with a blank filename are ignored without a log
                                            ' entry.
                                            If Not String.IsNullOrWhiteSpace(csvItem.Filename) Then

                                                'Check if file exists (Relative to File, if necessary)
                                                Dim csvFile As FileInformation = (From fff In fileList
                                                                                  Where fff.AbsoluteOriginalPath = csvItem.Filename).FirstOrDefault

                                                'Resolve to path of importing csv File.
                                                If csvFile Is Nothing AndAlso Settings.SourceType = GroupSettings.SourceTypeEnum.Files Then
                                                    ' A relative name is resolved against the manifest's
                                                    ' local folder, only for Files sources and only when
                                                    ' it is not in the batch. For example,
                                                    ' C:\Drop\list.csv with the row "a.wav" gives
                                                    ' C:\Drop\a.wav.
                                                    If Not Path.IsPathRooted(csvItem.Filename) Then
                                                        Dim folder As String
                                                        ' If combining the paths fails, the row keeps its
                                                        ' original name and the existence check below
                                                        ' decides.
                                                        Try
                                                            folder = Path.GetDirectoryName(File.LocalPath)
                                                            csvItem.Filename = Path.Combine(folder, csvItem.Filename)
                                                        Catch ex As Exception
                                                        End Try
                                                    End If

                                                    Try
                                                        If System.IO.File.Exists(csvItem.Filename) Then
                                                            ' The modification time is recorded, converted to
                                                            ' local time, only when downloads are limited to new
                                                            ' or changed files.
                                                            If Settings.DownloadConstraint = GroupSettings.DownloadConstraintEnum.NewOrChanged Then
                                                                Dim LastModified = New System.IO.FileInfo(csvItem.Filename).LastWriteTimeUtc
                                                                csvFile = New FileInformation With {
                                                                            .AbsoluteOriginalPath = csvItem.Filename,
                                                                            .Name = Path.GetFileName(csvItem.Filename),
                                                                            .LastModified = LastModified.ToLocalTime}
                                                            Else
                                                                csvFile = New FileInformation With {
                                                                        .AbsoluteOriginalPath = csvItem.Filename,
                                                                        .Name = Path.GetFileName(csvItem.Filename)}
                                                            End If
                                                        End If
                                                    Catch ex As Exception
                                                    End Try
                                                End If

                                                ' A row whose file can be found neither in the batch
                                                ' nor on disk is logged and dropped.
                                                If csvFile Is Nothing Then
                                                    BRDebug.Append($"file '{csvItem.Filename} in csv file '{File}' not found")
                                                    AddToLog(String.Format(My.Resources.ImporterGroupResources.File0InCsvFile1NotFoundText, csvItem.Filename, File))
                                                Else
                                                    ' The item gets a fresh FileInformation that carries
                                                    ' only the path. If the item's filename is not local
                                                    ' later on, the file is downloaded through this
                                                    ' object.
                                                    csvItem.FileInfo = New FileInformation With {.AbsoluteOriginalPath = csvFile.AbsoluteOriginalPath}

                                                    overrideMediaItems.Add(csvItem)
                                                End If
                                            End If
                                        Next
                                    End If
                                End Using
                            End Using
                        Catch ex As Exception
                            ' A read failure fails the whole manifest. Any rows already added stay
                            ' in the list but are never imported, because successful is now false.
                            successful = False
                            BRDebug.Append($"Exception {ex.Message} reading csv file '{File}'")
                            AddToLog(String.Format(My.Resources.ImporterGroupResources.FailedToReadCsvFile01Text, File, ex.Message))
                        End Try

                    Else
                        ' An external progress object is reused and its action list cleared
                        ' through the dispatcher. Otherwise a new progress object is created for
                        ' this download.
                        If _UsingExternalProgress AndAlso Progress IsNot Nothing Then
                            Progress.MultiLineCaption = Localisation.My.Resources.GeneralResources.DownloadingEllipsisText
                            DispatchService.Invoke(AddressOf Me.ClearActionList)
                        Else
                            Progress = New ProgressClass With {.MultiLineCaption = Localisation.My.Resources.GeneralResources.DownloadingEllipsisText}
                        End If

                        AddToLog(String.Format(My.Resources.ImporterGroupResources.RetrievingFile0EllipsisText, File.AbsoluteOriginalPath))

                        Try
                            ' The download may or may not happen before cancellation; the check
                            ' straight after it stops the batch before any item is built.
                            Await _Source.DownloadFileAsync(File, _cts.Token)

                            If _cts.IsCancellationRequested Then Exit For

                            ' Remote sources import from the local download path. HTTP and Podcast
                            ' force the title to File.Name, and Podcast, Dropbox and OneDrive use
                            ' File.Name in place of the file name taken from the path.
                            If transferFiles Then
                                overrideMediaItems.Add(New ImportItem(File.LocalPath, specificMediaId, Path.GetFileName(File.AbsoluteOriginalPath), File.AbsoluteOriginalPath) With {.FileInfo = File})
                            ElseIf filterHttp Then
                                overrideMediaItems.Add(New ImportItem(File.LocalPath, specificMediaId, Path.GetFileName(File.AbsoluteOriginalPath), File.AbsoluteOriginalPath) With {
                                                       .ForceItemTitle = File.Name, .FileInfo = File})
                            ElseIf filterPodcast Then
                                overrideMediaItems.Add(New ImportItem(File.LocalPath, specificMediaId, File.Name, File.AbsoluteOriginalPath) With {
                                                       .ForceItemTitle = File.Name, .FileInfo = File})
                            ElseIf filterDropbox Then
                                overrideMediaItems.Add(New ImportItem(File.LocalPath, specificMediaId, File.Name, File.AbsoluteOriginalPath) With {
                                                       .FileInfo = File})
                            ElseIf filterOnedrive Then
                                overrideMediaItems.Add(New ImportItem(File.LocalPath, specificMediaId, File.Name, File.AbsoluteOriginalPath) With {
                                                       .FileInfo = File})
                            ElseIf filterFiles Then
                                ' A Files source imports from the original path in place, with no
                                ' local copy, and keeps that path as OriginalLocation.
                                overrideMediaItems.Add(New ImportItem(File.AbsoluteOriginalPath, specificMediaId, Path.GetFileName(File.AbsoluteOriginalPath)) With {
                                                       .OriginalLocation = File.AbsoluteOriginalPath, .FileInfo = File})
                            End If
                        Catch ex As Exception
                            ' A failed download is logged and marks the file unsuccessful, so
                            ' nothing from it is imported.
                            AddToLog(String.Format(My.Resources.DatabaseResources.FailedToDownloadValueErrorText, File.AbsoluteOriginalPath, ex.Message))
                            successful = False
                        End Try
                    End If

                    If successful Then
                        If .DestinationIsMediaItemType Then

                            ' Every collected item is imported, whether it came from a direct
                            ' download or from a manifest row.
                            For Each item In overrideMediaItems
                                'For reliability download the file if
                                'not local
                                If Not BRGeneral.CheckFileExists(item.Filename) Then
                                    Await _Source.DownloadFileAsync(item.FileInfo, _cts.Token)

                                    ' Cancellation leaves the item loop and marks this file as
                                    ' not fully imported.
                                    If _cts.IsCancellationRequested Then
                                        successful = False
                                        Exit For
                                    End If

                                    'Now change filename to the local one just to be sure.
                                    item.Filename = item.FileInfo.LocalPath
                                End If

                                ' The source file's notes are copied onto every item, including
                                ' items that come from manifest rows.
                                item.OriginalLocationNotes = File.SourceFileNotes

                                ' A failed item makes the whole source file unsuccessful, but the
                                ' remaining items are still attempted.
                                Dim importOk = Await CheckFileAgainstMediaIdAsync(item)
                                If importOk Then
                                    AddToLog(String.Format(My.Resources.ImporterGroupResources.Imported0Into1Text, item.Filename, item.MediaId))
                                Else
                                    successful = False
                                End If
                                ' The item's post-import action only runs when its import
                                ' succeeded.
                                If importOk AndAlso item.FileInfo IsNot Nothing Then
                                    ' Post-import actions run per item, so a failed item keeps its
                                    ' source untouched.
                                    Await _Source.DoPostImportAsync(item.FileInfo)
                                End If
                            Next
                        Else

                            If .DestinationIsDirectory Then

                                ' If the folder cannot be checked or created, the file fails
                                ' without copying any item.
                                If SharedMethods.CreateDirectory(destinationFolder, True) Then
                                    For Each item In overrideMediaItems
                                        'For reliability download the file if
                                        'not local
                                        If Not BRGeneral.CheckFileExists(item.Filename) Then
                                            Await _Source.DownloadFileAsync(item.FileInfo, _cts.Token)

                                            If _cts.IsCancellationRequested Then
                                                successful = False
                                                Exit For
                                            End If

                                            'Now change filename to the local one just to be sure.
                                            item.Filename = item.FileInfo.LocalPath
                                        End If


                                        ' The target name comes from the item's original location.
                                        ' Podcast items use the name of the local download
                                        ' instead.
                                        Dim targetFile = Path.Combine(destinationFolder, Path.GetFileName(item.OriginalLocation))
                                        If Settings.SourceType = GroupSettings.SourceTypeEnum.Podcast Then
                                            targetFile = Path.Combine(destinationFolder,
                                                    Path.GetFileName(File.LocalPath))
                                        End If
                                        Dim delivered As Boolean = False
                                        Try
                                            ' An existing file with the same name in the
                                            ' destination is replaced.
                                            System.IO.File.Copy(item.Filename, targetFile, True)
                                            delivered = True
                                            AddToLog(String.Format(My.Resources.ImporterGroupResources.DeliveredFile0To1Text, item.Filename, targetFile))
                                        Catch ex As Exception
                                            successful = False
                                            Dim logString As String = BRDebug.ReportError($"delivering file {item.Filename} to {targetFile}", ex, True, False)
                                            AddToLog(logString)
                                        End Try
                                        ' As with imports, the item's post-import action runs only
                                        ' after its copy succeeded.
                                        If delivered AndAlso item.FileInfo IsNot Nothing Then
                                            Await _Source.DoPostImportAsync(item.FileInfo)
                                        End If
                                    Next
                                Else
                                    successful = False
                                    Dim logString As String = BRDebug.ReportError($"checking/creating the destination directory {destinationFolder}", "", True, False)
                                    AddToLog(logString)
                                End If
                            End If


                        End If
                        ' For non-CSV sources the item-level call above received this same File
                        ' object, so PostImportDone decides whether the action is repeated here.
                        If successful Then
                            If Not File.PostImportDone Then
                                'Try again
                                Await _Source.DoPostImportAsync(File)
                            End If

                            ' Records that a periodic check limited to a time window achieved at
                            ' least one fully successful import.
                            If Settings.CheckType = GroupSettings.CheckTypeEnum.Periodic AndAlso
                                    Settings.ConstrainCheckToTime Then
                                _succeededInConstrainedTime = True
                            End If
                        End If

                    End If

                Next
            End With

        End If

    End Function

End Class
End Namespace
