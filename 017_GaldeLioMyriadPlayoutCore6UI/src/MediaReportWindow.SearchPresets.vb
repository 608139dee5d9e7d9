' Saves, deletes and opens media library search presets, each stored as a JSON file named after
' the preset with the .mrs extension in the presets folder. SaveSearchPreset settles on the target
' file and confirms any overwrite, then passes the view model's current search parameters to
' SavePreset, which folds attribute selections into them, serializes them with Json.NET and writes
' the file. DeleteSearchPreset removes a preset file after confirmation. Clicking a gallery item
' forwards its preset name to OpenSearchPresetCommand. ExportMediaItem is a flat row of string,
' integer and TimeSpan properties.
Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Windows.Threading
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.Multimedia6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Localization
Imports GaldeLio.Common6.FileIO
Imports GaldeLio.Multimedia6.UI.iTunesFunctions
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadDatabaseCore6.WaveformCacheManager
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports System.Data.SqlClient
Imports Telerik.Windows.Controls
Imports Telerik.Windows
Imports Prism.Commands
Imports System.Windows
Imports Newtonsoft.Json

Partial Class MediaReportWindow
    Inherits Window
    Implements INotifyPropertyChanged

    Public Sub SaveSearchPreset(presetName As String)
        MetricsWatcher.TrackEvent("SaveSearchPreset")
        Dim presetFileName As String
        ' A non-empty name means an existing preset is being resaved, so the user is only asked to
        ' confirm the overwrite, with No as the default button.
        If presetName > "" Then 'overwriting preset with same name
            If MessageBox.Show(String.Format(My.Resources.PlayoutStringResources.AreYouSureYouWantToOverwrite0Text, presetName), GetApplicationTitle, MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then Exit Sub
            presetFileName = Path.Combine(GetPresetsPath, $"{presetName}.mrs")
        Else 'brand new preset
            ' A new name is requested from the user with input limited to file-name characters;
            ' cancelling the box abandons the save.
            If Not GoodInputbox.Show(Me, My.Resources.DatabaseResources.WhatDoYouWantToCallThisPresetQuestion, presetName, "", "Information Request", New GoodInputBoxParams(GoodInputBoxParams.ValidCharsEnum.FileName)) Then Exit Sub
            ' An empty name after the box closes is rejected rather than producing a file called
            ' ".mrs".
            If presetName = "" Then
                MessageBox.Show(My.Resources.PlayoutStringResources.YouMustEnterValidNameForThisPresetText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                Exit Sub
            Else
                presetFileName = Path.Combine(GetPresetsPath, $"{presetName}.mrs")
                ' Only newly typed names need this check, since a typed name may collide with a
                ' preset already on disk.
                If CheckFileExists(presetFileName) Then 'existing file
                    If MessageBox.Show(String.Format(My.Resources.PlayoutStringResources.ThereAlreadyPresetCalled0AreYouSureYouWantToOverwriteItQuestionText, presetName), GetApplicationTitle, MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then Exit Sub
                End If
            End If
        End If
        'everything is fine
        Dim searchMediaParams As SearchMediaParams = MediaLibraryControl.ViewModel.SearchMediaParams
        ' The confirmation shows the bare preset name; on failure SavePreset has already reported
        ' the error, so nothing more is shown.
        If SavePreset(presetFileName, searchMediaParams) Then MessageBox.Show(String.Format(My.Resources.PlayoutStringResources.YourSettingsHaveBeenSavedAs0Text, Path.GetFileNameWithoutExtension(presetFileName)), GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Asterisk)
    End Sub
    Private Function SavePreset(fileName As String, params As SearchMediaParams) As Boolean
        Try
            ' Attribute selections are copied into params first so the saved file captures them
            ' along with the other search settings.
            MediaLibraryControl.ViewModel.UpdateSearchParamsFromAttributes(params)
            Dim serializedParams As String = JsonConvert.SerializeObject(params)
            ' WriteAllText replaces any existing file of that name, which is why the overwrite is
            ' confirmed beforehand.
            File.WriteAllText(fileName, serializedParams)
            Return True
        Catch ex As Exception
            ' Any failure in updating, serializing or writing is reported and turned into False so
            ' the caller skips its success message.
            ReportError(String.Format(My.Resources.PlayoutStringResources.SavingSettingsToFile0Text, fileName), ex, False)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Backing field for the read-only command property; the command takes the preset name as its
    ''' parameter.
    ''' </summary>
    Private _DeleteSearchPresetCommand As DelegateCommand(Of String)
    Public ReadOnly Property DeleteSearchPresetCommand As DelegateCommand(Of String)
        Get
            Return _DeleteSearchPresetCommand
        End Get
    End Property

    Private Function CanDeleteSearchPreset(item As String) As Boolean
        ' Deletion is never disabled, whatever preset name is passed.
        Return True
    End Function

    Private Sub DeleteSearchPreset(item As String)
        MetricsWatcher.TrackEvent("DeleteSearchPreset")
        Dim presetFileName As String
        If MessageBox.Show(String.Format(My.Resources.PlayoutStringResources.AreYouSureYouWantToDeletePreset0Text, item), GetApplicationTitle, MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then Exit Sub
        ' The path is built exactly as when saving, so item must be the bare preset name without
        ' folder or extension.
        presetFileName = Path.Combine(GetPresetsPath, $"{item}.mrs")
        Try
            ' File.Delete does not throw when the file is already absent, so only real I/O or
            ' permission errors reach the handler.
            File.Delete(presetFileName)
        Catch ex As Exception
            ReportError(String.Format(My.Resources.PlayoutStringResources.DeletingPresetFile0Text, presetFileName), ex, False)
        End Try
    End Sub

    Private Sub PresetsGalleryItem_Click(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)
        ' Clicks from any other sender, or from items whose data context is not a search preset,
        ' are ignored.
        Dim presetsGalleryItem As RadGalleryItem = TryCast(sender, RadGalleryItem)
        If presetsGalleryItem IsNot Nothing Then
            Dim searchPreset As MediaLibrarySearchPreset = TryCast(presetsGalleryItem.DataContext, MediaLibrarySearchPreset)
            If searchPreset IsNot Nothing Then
                OpenSearchPresetCommand.Execute(searchPreset.PresetName)
            End If
        End If
    End Sub

    Partial Private Class ExportMediaItem
        Public Property ItemType As String
        Public Property MediaId As Integer
        Public Property ExternalReference As String
        Public Property Title As String
        Public Property Artists As String
        Public Property Description As String
        Public Property Category As String
        Public Property SecondaryCategory As String
        Public Property Type As String
        Public Property Gender As String
        Public Property Era As String
        Public Property Tags As String
        Public Property Intro As TimeSpan
        Public Property Extro As TimeSpan
        Public Property HasHook As String
        Public Property HasLoops As String
        Public Property FirstReleaseYear As String
        Public Property Ending As String
        Public Property AddedDate As String
        Public Property LastModifiedDate As String
        Public Property StartDate As String
        Public Property EndDate As String
        Public Property DeleteDate As String
    End Class
End Class
