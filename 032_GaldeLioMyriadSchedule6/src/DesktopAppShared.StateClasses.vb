' Holds small state objects that carry data between the steps of a file import into the media
' database, plus helpers that report replication events, set a window title and match an editor
' state to its window. The import objects form a chain: a step state points to a batch state, the
' batch to a database state, and that to the options holding the import arguments.
' PrepareNextFilesAsync reaches every setting through Batch.Owner.Options. The batch's NextMediaId
' and FurtherItemsProgress are shared by every step that points at that batch. Progress objects
' are shown to the user by being added to, and removed from, the main playout window's active task
' list.
Option Explicit On
Option Infer Off
Option Strict On

Imports System.Windows

Imports GaldeLio.Common6
Imports GaldeLio.Licensing6
Imports GaldeLio.Multimedia6
Imports GaldeLio.SmoothStream6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6

Imports GaldeLio.MyriadMediaEditorCore6
Imports GaldeLio.MyriadMediaEditorCore6.UI

Partial Friend Class DesktopAppShared

    Partial Friend NotInheritable Class ReplicationEventLogger
        Inherits System.Object
        ''' <summary>
        ''' Optional log that receives every event, whatever its level.
        ''' </summary>
        Public AppLog As GaldeLio.MyriadMediaEngineCore6.AppLog

        ''' <summary>
        ''' Fail and Warn events show a topmost modal box with the event text formatted into a
        ''' resource string. Logging continues only after the user dismisses the box. Every level is
        ''' then logged under the Playout source, with the level's enum name attached.
        ''' </summary>
        Friend Sub LogReplicationEvent(ByVal eventText As String, ByVal level As GaldeLio.MyriadPlayoutCore6.Replication.ReplicationClient.LogEventLevelEnum)
            Select Case level
                Case Replication.ReplicationClient.LogEventLevelEnum.Fail
                    HelperWpf.TopMostMessageBox.Show(String.Format(My.Resources.GeneralResources.FailedValueText, eventText), ___BRGeneral.GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Error)
                Case Replication.ReplicationClient.LogEventLevelEnum.Warn
                    HelperWpf.TopMostMessageBox.Show(String.Format(My.Resources.PlayoutStringResources.WarningValueText, eventText), ___BRGeneral.GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)

                Case Replication.ReplicationClient.LogEventLevelEnum.Info
            End Select

            ' When AppLog is Nothing, nothing is logged, and Info events leave no trace at all.
            AppLog?.Add(GaldeLio.MyriadMediaEngineCore6.AppLogItemStruct.SourceTypeEnum.Playout, level.EnumName, eventText)
        End Sub
    End Class

    ''' <summary>
    ''' Holds one request to import files onto a tile: the event arguments, the target tile and
    ''' whether existing items should be replaced.
    ''' </summary>
    Friend NotInheritable Class ImportRequestState
        Inherits System.Object
        Public Args As MyriadDatabaseCore6.IViewTileEditable.ImportFilesEventArgs
        Public Tile As MyriadDatabaseCore6.IViewTileEditable
        Public ReplaceExisting As Boolean
        ''' <summary>
        ''' Passing Nothing gives an empty state; otherwise all three fields are taken from the
        ''' other instance.
        ''' </summary>
        Sub New(ByVal other As DesktopAppShared.ImportRequestState)
            MyBase.New()
            If other IsNot Nothing Then
                Me.Args = other.Args
                Me.Tile = other.Tile
                Me.ReplaceExisting = other.ReplaceExisting
            End If
        End Sub
        ''' <summary>
        ''' Predicate that matches a station attribute to the forced category by AttributeNumber
        ''' alone. Args and its ForceCategoryAttribute must be set, or a NullReferenceException is
        ''' thrown.
        ''' </summary>
        Friend Function MatchesForceCategory(ByVal c As GaldeLio.MyriadMediaEngineCore6.StationAttribute) As Boolean
            Return c.AttributeNumber = Me.Args.ForceCategoryAttribute.AttributeNumber
        End Function
        ''' <summary>
        ''' Same AttributeNumber comparison and preconditions as MatchesForceCategory.
        ''' </summary>
        Friend Function MatchesForceCategory2(ByVal c As GaldeLio.MyriadMediaEngineCore6.StationAttribute) As Boolean
            Return c.AttributeNumber = Me.Args.ForceCategoryAttribute.AttributeNumber
        End Function
        Friend Function MatchesForceCategory3(ByVal c As GaldeLio.MyriadMediaEngineCore6.StationAttribute) As Boolean
            Return c.AttributeNumber = Me.Args.ForceCategoryAttribute.AttributeNumber
        End Function
    End Class

    Friend NotInheritable Class ImportConfirmState
        Inherits System.Object
        Public Message As String
        Public Request As DesktopAppShared.ImportRequestState
        ''' <summary>
        ''' Only Message is copied, so Request stays Nothing and must be assigned before
        ''' ConfirmImport, which dereferences it.
        ''' </summary>
        Sub New(ByVal other As DesktopAppShared.ImportConfirmState)
            MyBase.New()
            If other IsNot Nothing Then
                Me.Message = other.Message
            End If
        End Sub
        ''' <summary>
        ''' Asks the user a Yes/No/Cancel question in a box owned by the window that contains the
        ''' request's tile, with No as the default. Yes sets Request.ReplaceExisting to True, while
        ''' No and Cancel leave it as it was, so an earlier True is never reset here. The raw result
        ''' is returned so the caller can tell Cancel apart from No. Tile must be a
        ''' DependencyObject, or the DirectCast throws.
        ''' </summary>
        Friend Function ConfirmImport() As MessageBoxResult
            Dim result As MessageBoxResult = MessageBox.Show(Window.GetWindow(DirectCast(Me.Request.Tile, DependencyObject)), Message, My.Resources.PlayoutStringResources.ImportFilesOntoMediaWallText, MessageBoxButton.YesNoCancel, MessageBoxImage.Question, MessageBoxResult.No)
            If result <> MessageBoxResult.Cancel Then
                If result = MessageBoxResult.Yes Then Me.Request.ReplaceExisting = True
            End If
            Return result
        End Function
    End Class

    Friend NotInheritable Class ImportBatchState
        Inherits System.Object
        ''' <summary>
        ''' Single placeholder progress entry that tells the user how many files remain beyond the
        ''' group currently being prepared.
        ''' </summary>
        Public FurtherItemsProgress As GaldeLio.Common6.ProgressClass
        ''' <summary>
        ''' Next candidate media ID. PrepareNextFilesAsync assigns it and then increments it, so IDs
        ''' are handed out in ascending order across the batch.
        ''' </summary>
        Public NextMediaId As Integer
        Public Owner As DesktopAppShared.ImportDatabaseState
        ''' <summary>
        ''' Owner is not copied and must be set again on the copy.
        ''' </summary>
        Sub New(ByVal other As DesktopAppShared.ImportBatchState)
            MyBase.New()
            If other IsNot Nothing Then
                Me.FurtherItemsProgress = other.FurtherItemsProgress
                Me.NextMediaId = other.NextMediaId
            End If
        End Sub
        ''' <summary>
        ''' Takes the placeholder off the task list and drops the reference, so
        ''' PrepareNextFilesAsync creates a new one if files still remain later.
        ''' </summary>
        Friend Sub RemoveFurtherItemsProgress()
            Call My.Application.MainPlayoutWindow.ActiveTasks.CurrentActions.Remove(Me.FurtherItemsProgress)
            Me.FurtherItemsProgress = Nothing
        End Sub
    End Class

    Friend NotInheritable Class ImportStepState
        Inherits System.Object
        ''' <summary>
        ''' Index into FilesToImport where the next group of up to five files begins.
        ''' </summary>
        Public StartIndex As Integer
        Public ImportedFile As MyriadDatabaseCore6.MyriadMedia.ImportFileDetailsClass
        ''' <summary>
        ''' Not copied by the copy constructor.
        ''' </summary>
        Public Batch As DesktopAppShared.ImportBatchState
        Sub New(ByVal other As DesktopAppShared.ImportStepState)
            MyBase.New()
            If other IsNot Nothing Then
                Me.StartIndex = other.StartIndex
                Me.ImportedFile = other.ImportedFile
            End If
        End Sub
        ''' <summary>
        ''' Unlike ImportedFileState.RemoveImportedFileProgress, this also clears the progress
        ''' object's Actions. ImportedFile and its Params must be set. Remove runs before the
        ''' Nothing check, so a missing progress object is passed to it as Nothing.
        ''' </summary>
        Friend Sub RemoveImportedFileProgress()
            Call My.Application.MainPlayoutWindow.ActiveTasks.CurrentActions.Remove(Me.ImportedFile.Params.Progress)
            If Me.ImportedFile.Params.Progress IsNot Nothing Then
                If Me.ImportedFile.Params.Progress.Actions IsNot Nothing Then Me.ImportedFile.Params.Progress.Actions.Clear()
            End If
            Me.ImportedFile.Params.Progress = Nothing
        End Sub
        ''' <summary>
        ''' Prepares the group of at most five files that starts at StartIndex. Each file without an
        ''' ID gets a media ID, which is reserved, and then receives import parameters and a
        ''' progress entry. A file that already has a MediaId or Params skips that part, so
        ''' repeating a call over the same range neither reserves nor adds twice. Returns False when
        ''' a replace delete fails or no ID is available; files handled before that keep their IDs
        ''' and reservations. Example: StartIndex 0 with 12 files handles indices 0 to 4, ends with
        ''' i = 5 and shows 7 further items.
        ''' </summary>
        Friend Async Function PrepareNextFilesAsync() As System.Threading.Tasks.Task(Of Boolean)
            ' The placeholder is removed first and re-added at the end only if files remain, so it
            ' then sits after the per-file entries added in this call.
            If Me.Batch.FurtherItemsProgress IsNot Nothing Then
                Call My.Application.MainPlayoutWindow.ActiveTasks.CurrentActions.Remove(Me.Batch.FurtherItemsProgress)
            End If
            Dim i As Integer = Me.StartIndex
            ' The second bound limits the group to indices StartIndex through StartIndex + 4,
            ' which is five files.
            While i < Me.Batch.Owner.Options.Args.FilesToImport.Count And i <= Me.StartIndex + 4
                Dim fileDetails As MyriadDatabaseCore6.MyriadMedia.ImportFileDetailsClass = Me.Batch.Owner.Options.Args.FilesToImport(i)

                ' A MediaId of 0 marks a file that has no ID yet.
                If fileDetails.MediaId = 0 Then
                    ' If an item already exists at the candidate ID, replace mode deletes it.
                    ' Otherwise, if the ID is reported in use, the candidate moves to whatever
                    ' ReadFirstAvailableId returns for it.
                    Dim itemStatus As MyriadDatabaseCore6.MyriadMedia.ReadItemStatusResult = Await Me.Batch.Owner.Database.Media.ReadItemStatusAsync(Me.Batch.NextMediaId, False)
                    If itemStatus IsNot Nothing Then
                        If Me.Batch.Owner.Options.ReplaceExisting Then
                            If Await Me.Batch.Owner.Database.Media.DeleteItemAsync(Me.Batch.NextMediaId, Nothing, False) = False Then
                                Return False
                            End If
                        Else
                            If Me.Batch.Owner.Database.Media.ReadIdsInUse(Me.Batch.NextMediaId, Me.Batch.NextMediaId, False, True).Count > 0 Then
                                Me.Batch.NextMediaId = Me.Batch.Owner.Database.Media.ReadFirstAvailableId(Me.Batch.NextMediaId, False)
                            End If
                        End If
                    End If

                    ' Zero counts as no usable ID, the same value that marks an unassigned
                    ' MediaId, so preparation stops with False.
                    If Me.Batch.NextMediaId = 0 Then
                        Return False
                    Else
                        fileDetails.MediaId = Me.Batch.NextMediaId
                        Me.Batch.NextMediaId += 1

                        ' Reserves the ID right away, with captions naming the file and this
                        ' computer, so the number is held before the actual import runs. The flags
                        ' request force-purge and suppress delete error messages for the reserved
                        ' item.
                        Await Me.Batch.Owner.Database.Media.ReserveItemAsync(fileDetails.MediaId, MyriadMediaEngineCore6.MediaItem.ItemStatusFlags.ForcePurge Or MyriadMediaEngineCore6.MediaItem.ItemStatusFlags.SuppressDeleteErrorMessage, My.Resources.GeneralResources.ImportingText, String.Format(My.Resources.DatabaseResources.ImportingValueText, System.IO.Path.GetFileName(fileDetails.Filename)), String.Format(My.Resources.GeneralResources.OnComputerNameValueText, My.Computer.Name), My.Computer.Name, Nothing, False)

                    End If
                End If

                ' A set Params also marks that this file's progress entry was already created and
                ' added to the task list.
                If fileDetails.Params Is Nothing Then
                    Dim progress As New GaldeLio.Common6.ProgressClass

                    progress.MultiLine = True
                    progress.MultiLineCaption = String.Format(My.Resources.PlayoutStringResources.ImportingValueQuotesEllipsisText, System.IO.Path.GetFileNameWithoutExtension(fileDetails.Filename))
                    progress.ShowSuccess = True

                    ' The extension check ignores case. .zip files use the transport import
                    ' parameters, and every other file uses the media file parameters.
                    Select Case System.IO.Path.GetExtension(fileDetails.Filename).ToLower
                        Case ".zip"
                            Dim params As New MyriadDatabaseCore6.MyriadMedia.ImportTransportFileParams(MyriadDatabaseCore6.MyriadMedia.ImportTransportFileParams.ImportFlags.None)
                            ' In both branches the forced category is applied only together with a
                            ' forced item type; a category without a type is ignored.
                            If Me.Batch.Owner.Options.Args.ForceItemType.HasValue Then
                                params.Settings.ForceItemType = Me.Batch.Owner.Options.Args.ForceItemType
                                If Me.Batch.Owner.Options.Args.ForceCategoryAttribute IsNot Nothing Then
                                    params.Settings.AddForceAttribute(Me.Batch.Owner.Options.Args.ForceCategoryAttribute)
                                End If
                            End If
                            params.Progress = progress
                            params.PrepareProgress(My.Application.MyriadDatabase, fileDetails.Filename)
                            fileDetails.Params = params
                        Case Else
                            Dim params As New MyriadDatabaseCore6.MyriadMedia.ImportMediaFileParams(MyriadDatabaseCore6.MyriadMedia.ImportMediaFileParams.ImportFlags.Default)
                            ' Only media files get the automatic stop time flag and the title and
                            ' artist overrides. The title is forced only when ItemTitle is
                            ' non-empty.
                            If Me.Batch.Owner.Database.DatabaseSettings.Media.ImportAudioAutoTop Then
                                params.Flags = params.Flags Or MyriadDatabaseCore6.MyriadMedia.ImportMediaFileParams.ImportFlags.SetItemStopTimeAutomatically
                            End If
                            If Me.Batch.Owner.Options.Args.ForceItemType.HasValue Then
                                params.Settings.ForceItemType = Me.Batch.Owner.Options.Args.ForceItemType
                                If Me.Batch.Owner.Options.Args.ForceCategoryAttribute IsNot Nothing Then
                                    params.Settings.AddForceAttribute(Me.Batch.Owner.Options.Args.ForceCategoryAttribute)
                                End If
                            End If
                            If Me.Batch.Owner.Options.Args.ItemTitle > "" Then
                                params.Settings.ForceItemTitle = Me.Batch.Owner.Options.Args.ItemTitle
                            End If
                            If Me.Batch.Owner.Options.Args.ArtistNames IsNot Nothing Then
                                params.Settings.ForceArtistNames = Me.Batch.Owner.Options.Args.ArtistNames
                            End If
                            params.Progress = progress
                            params.PrepareProgress(My.Application.MyriadDatabase, fileDetails.Filename)
                            fileDetails.Params = params
                    End Select
                    Call My.Application.MainPlayoutWindow.ActiveTasks.CurrentActions.Add(progress)

                End If

                i = i + 1
            End While

            ' Example: 12 files from StartIndex 5 stop at i = 10, so the placeholder reports 2
            ' further items. From StartIndex 10 the loop ends at i = 12 and no placeholder is
            ' shown.
            If i < Me.Batch.Owner.Options.Args.FilesToImport.Count Then
                If Me.Batch.FurtherItemsProgress Is Nothing Then
                    Me.Batch.FurtherItemsProgress = New ProgressClass With {
                        .MultiLine = True,
                        .ShowSuccess = True
                    }
                End If

                Me.Batch.FurtherItemsProgress.MultiLineCaption = String.Format(My.Resources.PlayoutStringResources.ValueFurtherItemsToImportEllipsisText, Me.Batch.Owner.Options.Args.FilesToImport.Count - i)
                ' The removal at the top of the method keeps the placeholder from being listed
                ' twice.
                My.Application.MainPlayoutWindow.ActiveTasks.CurrentActions.Add(Me.Batch.FurtherItemsProgress)
            End If

            Return True
        End Function
    End Class

    Friend NotInheritable Class ImportOptionsState
        Inherits System.Object
        ''' <summary>
        ''' Arguments for the whole import, whose FilesToImport list the steps walk through.
        ''' </summary>
        Public Args As MyriadDatabaseCore6.IViewTileEditable.ImportFilesEventArgs
        ''' <summary>
        ''' When True, an existing item at a candidate ID is deleted instead of being skipped.
        ''' </summary>
        Public ReplaceExisting As Boolean
        Sub New(ByVal other As DesktopAppShared.ImportOptionsState)
            MyBase.New()
            If other IsNot Nothing Then
                Me.Args = other.Args
                Me.ReplaceExisting = other.ReplaceExisting
            End If
        End Sub
    End Class

    Friend NotInheritable Class ImportDatabaseState
        Inherits System.Object
        Public Database As MyriadDatabaseCore6.MyriadDatabase
        Public Options As DesktopAppShared.ImportOptionsState
        ''' <summary>
        ''' Only Database is copied; Options stays Nothing until assigned.
        ''' </summary>
        Sub New(ByVal other As DesktopAppShared.ImportDatabaseState)
            MyBase.New()
            If other IsNot Nothing Then
                Me.Database = other.Database
            End If
        End Sub
    End Class

    Friend NotInheritable Class ImportedFileState
        Inherits System.Object
        Public ImportedFile As MyriadDatabaseCore6.MyriadMedia.ImportFileDetailsClass
        Sub New(ByVal other As DesktopAppShared.ImportedFileState)
            MyBase.New()
            If other IsNot Nothing Then
                Me.ImportedFile = other.ImportedFile
            End If
        End Sub
        ''' <summary>
        ''' Drops the progress object without clearing its Actions. ImportedFile and Params must be
        ''' set.
        ''' </summary>
        Friend Sub RemoveImportedFileProgress()
            Call My.Application.MainPlayoutWindow.ActiveTasks.CurrentActions.Remove(Me.ImportedFile.Params.Progress)
            Me.ImportedFile.Params.Progress = Nothing
        End Sub
    End Class

    Friend NotInheritable Class TitleWindowState
        Inherits System.Object
        Public TargetWindow As Window
        Sub New()
            MyBase.New()
        End Sub
    End Class

    Friend NotInheritable Class TitleChangeState
        Inherits System.Object
        Public NewTitle As String
        Public Owner As DesktopAppShared.TitleWindowState
        Sub New()
            MyBase.New()
        End Sub
        ''' <summary>
        ''' Owner and its TargetWindow must be set. Title is a WPF property, so this must run on the
        ''' window's own thread.
        ''' </summary>
        Friend Sub ApplyTitle()
            Me.Owner.TargetWindow.Title = Me.NewTitle
        End Sub
    End Class

    Friend NotInheritable Class SmoothEditWindowMatch
        Inherits System.Object
        Public EditWindow As SmoothEditWindow
        Sub New()
            MyBase.New()
        End Sub
        ''' <summary>
        ''' Compares by reference, so only the exact SmoothEditWindow instance matches. s must not
        ''' be Nothing.
        ''' </summary>
        Private Function IsStateOfEditWindow(ByVal s As DesktopAppShared.SmoothEditorState) As Boolean
            Return s.Window Is Me.EditWindow
        End Function
    End Class

End Class
