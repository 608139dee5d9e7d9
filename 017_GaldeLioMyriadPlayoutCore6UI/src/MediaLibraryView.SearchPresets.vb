' Saves, loads and deletes media library search presets. Each preset is a SearchMediaParams object
' stored as JSON in a ".mrs" file named after the preset, inside the folder returned by
' GetPresetsPath. Opening a preset deserializes the file, pushes its values into the view model
' attributes and then refreshes the display. Saving does the reverse: it copies the attributes
' back into the parameters before writing. File errors are reported through ReportError instead of
' being raised, and gallery clicks reach opening through OpenSearchPresetCommand.
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadPlayoutCore6.UI.My.Resources
Imports Newtonsoft.Json
Imports Prism.Commands
Imports System.IO
Imports System.Windows
Imports System.Windows.Input
Imports Telerik.Windows.Controls

Partial Public Class MediaLibraryView
    Inherits System.Windows.Controls.UserControl

#Region " Search Presets "

    Public Sub OpenSearchPreset(presetName As String)
        MetricsWatcher.TrackEvent("OpenSearchPreset")

        Dim fileName As String = Path.Combine(GetPresetsPath(), $"{presetName}.mrs")
        ' A missing preset file is ignored silently, with no message to the user.
        If Not File.Exists(fileName) Then
            Exit Sub
        End If

        Try
            Dim serializedText = File.ReadAllText(fileName)
            Dim params = JsonConvert.DeserializeObject(Of SearchMediaParams)(serializedText)

            If params IsNot Nothing Then
                ' The bypass flag comes from the current search, not from the file. It is True
                ' when there are no current search parameters.
                params.BypassDateHourRestrictions = ViewModel?.SearchMediaParams Is Nothing OrElse ViewModel.SearchMediaParams.BypassDateHourRestrictions
                ' Attributes are filled from the loaded parameters before those parameters replace
                ' the current ones, and the display is refreshed only after both steps.
                ViewModel.UpdateAttributesFromSearchParams(params)
                ViewModel.SearchMediaParams = params

                ViewModel.RefreshDisplayCommand.Execute()
            End If

        Catch ex As Exception
            ReportError(String.Format(PlayoutStringResources.ReadingPresetFromText, fileName), ex, False)
        End Try
    End Sub

    Public Sub SaveSearchPreset(presetName As String)
        MetricsWatcher.TrackEvent("SaveSearchPreset")

        Dim fileName As String

        ' Any non-empty name counts as an existing preset, so the user is asked to confirm the
        ' overwrite. An empty or Nothing name makes the user type a new one.
        If presetName > "" Then
            If MessageBox.Show(String.Format(PlayoutStringResources.AreYouSureYouWantToOverwrite0Text, presetName), GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then Exit Sub

            fileName = Path.Combine(GetPresetsPath(), $"{presetName}.mrs")
        Else

            ' If the input box returns False, nothing is saved.
            If Not GoodInputbox.Show(Me, DatabaseResources.WhatDoYouWantToCallThisPresetQuestion, presetName, "", "Information Request",
                                     New GoodInputBoxParams(GoodInputBoxParams.ValidCharsEnum.File)) Then Exit Sub

            If presetName = "" Then

                MessageBox.Show(PlayoutStringResources.YouMustEnterValidNameForThisPresetText,
                GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)

                Exit Sub
            End If

            fileName = Path.Combine(GetPresetsPath(), $"{presetName}.mrs")

            ' The overwrite question is asked only when a file with the typed name already exists.
            If CheckFileExists(fileName) Then
                If MessageBox.Show(String.Format(PlayoutStringResources.ThereAlreadyPresetCalled0AreYouSureYouWantToOverwriteItQuestionText, presetName),
                   GetApplicationTitle(), MessageBoxButton.YesNo,
                   MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then Exit Sub
            End If

        End If

        Dim params = ViewModel.SearchMediaParams


        If SavePreset(fileName, params) Then
            MessageBox.Show(String.Format(PlayoutStringResources.YourSettingsHaveBeenSavedAs0Text, Path.GetFileNameWithoutExtension(fileName)),
                            GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Information)
        End If
    End Sub


    Private Function SavePreset(fileName As String, params As SearchMediaParams) As Boolean
        Try
            ' Attributes are written into the parameters before serializing, so the file holds the
            ' current attribute selections.
            ViewModel.UpdateSearchParamsFromAttributes(params)
            Dim serializedText As String = JsonConvert.SerializeObject(params)
            ' Creating the folder first lets the very first save succeed when the presets folder
            ' does not exist yet.
            SharedMethods.CreateDirectory(Path.GetDirectoryName(fileName), False)
            File.WriteAllText(fileName, serializedText)
        Catch ex As Exception
            ReportError(String.Format(PlayoutStringResources.SavingSettingsToFile0Text, fileName), ex, False)
            Return False
        End Try
        ' Returns True only when every step above succeeded, and the caller shows its confirmation
        ' only in that case.
        Return True
    End Function

    ''' <summary>
    ''' The command parameter is the preset name. Because CanDeleteSearchPreset returns True, the
    ''' command is always enabled.
    ''' </summary>
    Public ReadOnly Property DeleteSearchPresetCommand As DelegateCommand(Of String) = New DelegateCommand(Of String)(AddressOf DeleteSearchPreset, AddressOf CanDeleteSearchPreset)

    Private Function CanDeleteSearchPreset(item As String) As Boolean
        Return True
    End Function

    Private Sub DeleteSearchPreset(item As String)
        MetricsWatcher.TrackEvent("DeleteSearchPreset")


        If MessageBox.Show(String.Format(PlayoutStringResources.AreYouSureYouWantToDeletePreset0Text, item), GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then Exit Sub
        ' Builds the path the same way as opening and saving, so names must match exactly.
        Dim fileName As String = Path.Combine(GetPresetsPath(), $"{item}.mrs")
        Try
            File.Delete(fileName)
        Catch ex As Exception
            ReportError(String.Format(PlayoutStringResources.DeletingPresetFile0Text, fileName), ex, False)
        End Try
    End Sub

    Private Sub PresetsGalleryItem_Click(sender As Object, e As MouseButtonEventArgs)
        Dim galItem As RadGalleryItem = TryCast(sender, RadGalleryItem)
        If galItem Is Nothing Then Exit Sub

        ' Clicks are ignored unless the sender is a gallery item whose DataContext is a
        ' MediaLibrarySearchPreset.
        Dim presetItem As MediaLibrarySearchPreset = TryCast(galItem.DataContext, MediaLibrarySearchPreset)
        If presetItem Is Nothing Then Exit Sub

        OpenSearchPresetCommand.Execute(presetItem.PresetName)
    End Sub

#End Region

#Region " Controls "

#End Region

End Class
