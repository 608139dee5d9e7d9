' Loads the editor window's settings and shows an audio item's waveform in SmoothEditWindow.
' LoadSettingsAsync takes the database, user and pad player from the application, sets up the
' editor control and media devices, passes the database and station ids to the view model, and
' reads Smooth presets. DisplayWaveformAsync either opens the full editor (Preview) or cues a
' full-length copy of the item and draws peak data on the waveform control (Live). Note types and
' custom fields are filled from the database without being awaited by their callers.
' ResolveMediaLocationAsync resolves an item's location through the directory database.
Option Explicit On
Option Strict On
Option Infer On

Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows.Threading
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.Directory6
Imports GaldeLio.Licensing6
Imports GaldeLio.MyriadAXWrappers
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.UI
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports GaldeLio.MyriadPlayoutCore6
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports GaldeLio.SmoothStream6
Imports HardcoreClient6
Imports Telerik.Windows.Controls
Imports XceedToolkitPlus.Controls
Imports GaldeLio.Common6.UI.EventHolder
Imports GaldeLio.Publishing6.UI
Imports GaldeLio.MyriadCore6.ApplicationShortcuts
Imports GaldeLio.Common6.ExtensionMethods
Imports GaldeLio.Common6.Models
Imports System.Windows
Imports GaldeLio.Multimedia6
Imports GaldeLio.MyriadDatabaseCore6.ReadOnlyMediaSecondTierCategory
Imports Microsoft.Win32
Imports GaldeLio.MyriadCore6.UI.RecurrenceSelectorControl
Imports GaldeLio.Common6.UI.ExportContentToDirectoryWindow
Imports GaldeLio.MyriadDatabaseCore6.UI.CustomFields
Imports GaldeLio.MyriadDatabaseCore6.UI.StationAttributesEditorControl
Imports Telerik.Windows.Controls.GridView
Imports GaldeLio.Licensing6.UI
Imports GaldeLio.MyriadDatabaseCore6.Presets
Imports GaldeLio.Common6.UI.EventHolder.DrawOrientationEnum
Imports System.Media
Imports System.Windows.Interop
Imports GaldeLio.MyriadMediaEngineCore6.EditorControlInterface
Imports GaldeLio.MyriadMediaEngineCore6.MediaPlayerBase
Imports GaldeLio.MyriadPlayoutCore6.UI.PreviewAudioFileControl
Imports Xceed.Wpf.Toolkit
Imports GaldeLio.HardCoreClient6.PublishExport
Imports System.Windows.Controls
Imports GaldeLio.MyriadMediaEngineCore6.ShallowCopyable
Imports GaldeLio.MyriadMediaEngineCore6.EditorControlInterface.SelectionGranularityEnum
Imports GaldeLio.MyriadMediaEngineCore6.ProcessState
Imports GaldeLio.MyriadMediaEngineCore6.ProcessState.ProcessTypeEnum
Imports GaldeLio.MyriadPlayoutCore6.UI.SmoothEditClass
Imports GaldeLio.MyriadPlayoutCore6.UI.SmoothEditEditBaseClass
Imports GaldeLio.MyriadPlayoutCore6.UI.SmoothEditMultipleEditClass
Imports GaldeLio.Publishing6
Imports GaldeLio.SmoothStream6.MediaItemDescriptionExtensions
Imports GaldeLio.SmoothStream6.ProductInfoExtenionMethods
Imports System.Text.Json
Imports System.Threading.Tasks
Imports GaldeLio.MyriadCore6.MediaCoreFunctionsClass
Imports GaldeLio.MyriadMediaEngineCore6.NewsAudioItem
Imports DateTimeTextBox = GaldeLio.Common6.UI.DateTimeTextBox
Imports System.IO
Imports System.Xml.Serialization
Imports GaldeLio.Common6.UI.DrawAudioAndAnnotationsControl
Imports GaldeLio.MyriadMediaEngineCore6.PreviewCounts
Imports Telerik.Windows.Controls.RichTextBoxUI
Imports GaldeLio.SmoothStream6.SmoothStreamShared
Imports GaldeLio.MyriadMediaEngineCore6.ShellMove
Imports GaldeLio.MultiMedia6.ExportVideoSettingsWindow
Imports GaldeLio.Common6.UI.DesktopFolderPicker
Imports GaldeLio.Common6.UI.Pagination.BreadCrumbsMenuItem
Imports GaldeLio.Publishing6.ArchiveExportWindow
Imports GaldeLio.Common6.UI.GridViewShared
Imports GaldeLio.MyriadDatabaseCore6.FieldValues
Imports GaldeLio.MyriadDatabaseCore6.UI.StationAttributesEditorControl.ComparedAttributes

Partial Public Class SmoothEditWindow
    Inherits Window
    Implements INotifyPropertyChanged, IJogable

#Region "methods"

    ''' <summary>
    ''' Only audio items get a waveform; a missing or non-audio item just switches the window to
    ''' Live mode and returns.
    ''' </summary>
    Private Async Function DisplayWaveformAsync(displayMode As EditMediaTypeEnum?) As Task
        If MediaItem Is Nothing OrElse MediaItem.ContentType <> MediaContentTypesEnum.Audio Then
            OpenEditorMode = EditMediaTypeEnum.Live
            Exit Function
        End If
        ' A Nothing mode is treated as Live.
        If displayMode Is Nothing Then displayMode = EditMediaTypeEnum.Live
        ' Content existence is checked only while still Unknown, so the Exists test in the Live
        ' branch works on a known state.
        If _MediaItem.ContentExists = ContentExistsEnum.Unknown Then
            _MediaItem.CheckContentExists()
        End If
        If displayMode = EditMediaTypeEnum.Preview Then
            Const methodName As String = "Calling OpenFullEditor"
            ___BRDebug.Append(methodName)
            Dim opened = Await OpenFullEditorAsync(DetailsFlagsEnum.None)
            ' When the full editor cannot open the file, the user is warned, the details are
            ' cleared with the New flag and the method stops without touching OpenEditorMode.
            If opened = False Then
                MessageBox.Show("The audio file could not be opened because it's corrupt or in an unsupported format", GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
                Await ClearDetailsAsync(DetailsFlagsEnum.[New])
                Const methodName1 As String = "File is corrupt"
                ___BRDebug.ExitMethod(methodName1)
                Exit Function
            End If
        ElseIf displayMode = EditMediaTypeEnum.Live Then
            Const methodName As String = "Checking for length for preview open"
            ___BRDebug.Append(methodName)
            If _MediaItem.ContentExists = ContentExistsEnum.Exists Then
                ' A deep copy is cued so widening the range to the whole file leaves the edited
                ' item's own start and end alone; e.g. an item trimmed to 0:05–2:50 of a 3:00 file
                ' is cued as 0:00–3:00.
                Dim previewMediaItem = _MediaItem.DeepCopy
                previewMediaItem.MediaLength.Start = TimeSpan.Zero
                previewMediaItem.MediaLength.End = previewMediaItem.TotalLength
                Await _Player.CueItemAsync(previewMediaItem, Nothing)

                ' Peak data is read only when the database enables peak files; on a read failure
                ' Me.PeakFile is reset to Nothing, the waveform control's peak file is not
                ' replaced, and the display is still refreshed.
                If _MyriadDatabase.DatabaseSettings.Media.PeakFilesEnabled Then
                    Me.PeakFile = New PeakFile
                    If _PeakFile.ReadAudioPeakFile(_MediaItem.MediaLocation, False) <> PeakFile.PeakFileErrorEnum.Success Then
                        Me.PeakFile = Nothing
                    Else
                        WaveFormDisplay.PeakFile = _PeakFile
                    End If
                    WaveFormDisplay.MediaItem = _MediaItem
                    WaveFormDisplay.UpdateDisplay(True)
                End If
                ' Seeking to the start happens only if the player actually holds content after
                ' cueing.
                If _Player.State.HasContent Then
                    SeekStartAsync()
                End If

            End If
            ' Live mode, zoom buttons and markers are updated even when the content does not
            ' exist.
            OpenEditorMode = EditMediaTypeEnum.Live
            UpdateZoomButtons()
            Const methodName2 As String = "Updating Markers"
            ___BRDebug.Append(methodName2)
            UpdateMarkers()
        Else
            ' Any other mode also falls back to Live.
            OpenEditorMode = EditMediaTypeEnum.Live
        End If
    End Function

    ''' <summary>
    ''' Async Sub, so callers cannot await it; NoteTypes is set whenever the database read
    ''' completes.
    ''' </summary>
    Private Async Sub FillNoteTypesFromDatabaseAsync()
        NoteTypes = Await _MyriadDatabase.ReadNoteTypesAsync
    End Sub

    ''' <summary>
    ''' Builds one entry per custom field type defined in the database, so item values whose key has
    ''' no matching type are not shown; Async Sub, so the result arrives later.
    ''' </summary>
    Private Async Sub PopulateCustomFields()
        If _MediaItem Is Nothing OrElse _MyriadDatabase Is Nothing Then Exit Sub
        Dim customFieldTypes = Await _MyriadDatabase.ReadMediaCustomFieldTypesAsync()
        If customFieldTypes IsNot Nothing Then
            Dim newCustomFields As New TrulyObservableCollection(Of SmoothEditCustomFieldClass)
            For Each customFieldType In customFieldTypes
                Dim customField As New SmoothEditCustomFieldClass(customFieldType)
                If _MediaItem.CustomFields IsNot Nothing Then
                    With customFieldType
                        ' Item values are keyed by the integer form of FieldType; types the item
                        ' lacks keep the entry's default value.
                        If _MediaItem.CustomFields.ContainsKey(CType(.FieldType, Integer)) Then
                            customField.Value = _MediaItem.CustomFields.Item(CType(.FieldType, Integer))
                        End If
                    End With
                End If
                newCustomFields.Add(customField)
            Next
            ' The whole collection is replaced at once rather than edited in place; if the
            ' database returns no types, the current display is left as it was.
            CustomFieldsDisplay = newCustomFields
        End If
    End Sub



    ''' <summary>
    ''' Order matters: the database, user and pad player must be set before the editor control,
    ''' media devices and view model use them.
    ''' </summary>
    Public Async Function LoadSettingsAsync() As Task(Of Boolean)
        ___BRDebug.EnterMethod()

        Me.MyriadDatabase = My.Application.MyriadDatabase
        Me.CurrentUser = My.Application.CurrentUser
        Me._PadMediaListPlayer = My.Application.PadMediaListPlayer
        ' Raised so bindings to these two properties re-read their values after the new database
        ' and user are in place.
        Call NotifyPropertyChanged("ShowDescriptions")
        Call NotifyPropertyChanged("ShowTimings")

        LoadEditorControl()

        SetupMediaDevices()

        ViewModel.MyriadDatabase = _MyriadDatabase
        ViewModel.StationId = _StationId
        ViewModel.AttributesStationId = _AttributesStationId
        Await ViewModel.SetDirectoryDatabaseAsync(My.Application.DirectoryDatabase)

        Dim presetItems = New System.Collections.ObjectModel.ObservableCollection(Of GaldeLio.MyriadDatabaseCore6.PresetItem)
        Try
            ' Result blocks until the presets are read; any failure here is swallowed and leaves
            ' the preset list empty.
            presetItems.AddRange(Presets.ReadPresets(MyriadDatabase, Presets.PresetTypeEnum.Smooth)?.Result)
        Catch ex As Exception
            ' Unable to read presets.
        End Try

        HourRestrictionsPresets = presetItems
        ' With no presets, the selection becomes Nothing.
        SelectedHourRestrictionPreset = HourRestrictionsPresets.FirstOrDefault
        Await ViewModel.ReadAllStationsAndAttributesAsync(False)

        ___BRDebug.ExitMethod()

        ' Returns True whenever it completes; errors outside the preset read propagate to the
        ' caller instead.
        Return True
    End Function

#End Region

    ''' <summary>
    ''' Its (sender, item) signature fits a player callback; sender is not used, and the item's
    ''' location is resolved in place.
    ''' </summary>
    Public Shared Async Function ResolveMediaLocationAsync(sender As MediaPlayerBase, item As MediaItem) As Task
        Await DbCoreShared.ResolveMediaItemLocationAsync(item, My.Application.DirectoryDatabase)
    End Function


End Class
