' Loads the text-to-speech voices offered by three providers (local, Azure and Google) into the
' station settings window and matches them to the voice stored in the station's AiVoiceLink
' settings. Each loader asks a provider-specific generator for its voices, grouped by locale,
' while a wait cursor shows. It stores the list in that provider's collection property and, if no
' voice reference is saved yet, picks the first voice of the locale named by the current thread
' culture. It then scans all groups for the saved reference and sets the selected locale and voice
' properties that the window uses.
Imports System.Windows.Controls.Primitives

Imports GaldeLio.Common6.UI.NarakeetVoiceGenerator
Imports GaldeLio.MyriadDatabaseCore6

Imports CsvHelper.Configuration
Imports System.Windows.Markup
Imports System.Media
Imports GaldeLio.Common6.UI
Imports GaldeLio.Common6
Imports GaldeLio.Multimedia6.UI
Imports GaldeLio.Multimedia6
Imports Telerik.Windows.Controls.Data.PropertyGrid
Imports Xceed.Wpf.Toolkit.PropertyGrid.Attributes
Imports Microsoft.Web.WebView2.Wpf
Imports Dropbox.Api
Imports Microsoft.Web.WebView2.Core
Imports Newtonsoft.Json
Imports CsvHelper
Imports System.Text.RegularExpressions
Imports ExcelDataReader
Imports GaldeLio.MyriadPublicData.Core
Imports System.Web

Partial Friend Class StationSettingsWindow
    Inherits Window

    Private Async Function LoadLocalVoiceInformationAsync() As Task

        ' Awaits an already finished task, so the method continues at once with no real delay.
        Await Task.CompletedTask

        Dim LocalVoiceInformation = Me.StationSettings.AiVoiceLink

        Using Cursor = New Common6.WaitCursor

            ' Passes False, so the local loader never forces a refresh of the voice list.
            Dim ResultOfLoadingVoices = Await New LocalAiVoiceLinkGenerator(LocalVoiceInformation, Me._MyriadDatabase.FileLocations).GetAvailableVoicesAsync(False, _MyriadDatabase.DatabaseName, Me.StationId)
            ' In Visual Basic, comparing a string with "" treats Nothing as empty, so only a
            ' non-empty message counts as a failure; a null result or a null message falls through
            ' to the next check.
            If ResultOfLoadingVoices?.FailOrExceptionMessage > "" Then
                ' Cancels the wait cursor override before the message box opens, so the warning is
                ' not shown under a busy cursor.
                Cursor.DisableCursorOverride = True
                MessageBox.Show($"{ResultOfLoadingVoices.FailOrExceptionMessage()}", GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
                Return
            End If
            ' A result with neither a message nor a voice list ends the method silently, leaving
            ' the previous list and selection unchanged.
            If ResultOfLoadingVoices?.Result Is Nothing Then
                Return
            End If
            Me.AllLocalVoicesByLocale = ResultOfLoadingVoices.Result

        End Using

        ' Picks a default voice only when none is saved. For example, with culture "en-GB" a group
        ' whose Locale is "en-gb" matches, because the comparison ignores case, and its first
        ' voice's reference is written into the settings.
        If String.IsNullOrWhiteSpace(LocalVoiceInformation.LocalVoiceReference) Then
            ' see if we can find a match for current locale
            Dim BestMatchInLanguage As VoicesByLocale = Me.AllLocalVoicesByLocale.
                Where(Function(v) v.Locale.Equals(System.Threading.Thread.CurrentThread.CurrentCulture.Name, StringComparison.InvariantCultureIgnoreCase)).
                FirstOrDefault()
            If BestMatchInLanguage IsNot Nothing Then
                Dim FirstVoice = BestMatchInLanguage.Voices.FirstOrDefault()
                LocalVoiceInformation.LocalVoiceReference = FirstVoice.Reference
            End If
        End If

        ' Exit For only leaves the inner loop, so this flag also stops the outer loop once a match
        ' is found. If the reference is still empty or not in the list, no match occurs and the
        ' selected properties keep their earlier values.
        Dim FoundVoice As Boolean
        For Each VoicesByLocale In Me.AllLocalVoicesByLocale
            For Each Voice In VoicesByLocale.Voices
                If (Voice.Reference.Equals(LocalVoiceInformation.LocalVoiceReference, StringComparison.InvariantCultureIgnoreCase)) Then
                    Me.SelectedLocalVoiceLocale = VoicesByLocale
                    Me.SelectedLocalVoice = Voice
                    FoundVoice = True
                    Exit For
                End If
            Next
            If FoundVoice Then
                Exit For
            End If
        Next

    End Function

    Private Async Sub DownloadAzureVoiceInformationButton_Click(sender As Object, e As RoutedEventArgs)
        Await DownloadAzureVoiceInformationAsync(True)
    End Sub
    Private Async Function DownloadAzureVoiceInformationAsync(forceRefresh As Boolean) As Task
        Dim AzureVoiceInformation = Me.StationSettings.AiVoiceLink

        ' Azure needs both a subscription key and a region before any request is made; the
        ' null-conditional also covers a missing AiVoiceLink.
        If String.IsNullOrWhiteSpace(AzureVoiceInformation?.AzureSubscriptionKey) OrElse String.IsNullOrWhiteSpace(AzureVoiceInformation?.AzureRegion) Then
            MessageBox.Show(My.Resources.DatabaseSettingsResources.YouMustEnterYourAzureSubscriptionKeyAzureRegionFirstText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Return
        End If

        Using Cursor = New Common6.WaitCursor

            ' Passes forceRefresh on to the generator, and the button handler always passes True.
            Dim ResultOfLoadingVoices = Await New AzureAiVoiceLinkGenerator(AzureVoiceInformation, Me._MyriadDatabase.FileLocations).GetAvailableVoicesAsync(forceRefresh, _MyriadDatabase.DatabaseName, Me.StationId)
            If ResultOfLoadingVoices?.FailOrExceptionMessage > "" Then
                Cursor.DisableCursorOverride = True
                MessageBox.Show($"{ResultOfLoadingVoices.FailOrExceptionMessage()}", GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
                Return
            Else
                ' Unlike the local and Google loaders, an empty Azure result is reported to the
                ' user as a likely key or access problem.
                If ResultOfLoadingVoices?.Result Is Nothing Then
                    Cursor.DisableCursorOverride = True
                    MessageBox.Show(My.Resources.DatabaseSettingsResources.NoVoiceInfoCouldBeDownloadedFromAzureCheckYourSubscriptionKeyStillHaveValidAccessText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                    Return
                End If
            End If

            Me.AllAzureVoicesByLocale = ResultOfLoadingVoices.Result
        End Using

        If String.IsNullOrWhiteSpace(AzureVoiceInformation.AzureVoiceReference) Then
            ' see if we can find a match for current locale
            Dim BestMatchInLanguage As VoicesByLocale = Me.AllAzureVoicesByLocale.
                Where(Function(v) v.Locale.Equals(System.Threading.Thread.CurrentThread.CurrentCulture.Name, StringComparison.InvariantCultureIgnoreCase)).
                FirstOrDefault()
            If BestMatchInLanguage IsNot Nothing Then
                Dim FirstVoice = BestMatchInLanguage.Voices.FirstOrDefault()
                AzureVoiceInformation.AzureVoiceReference = FirstVoice.Reference
                ' Takes the first style the voice lists, or Nothing when the voice has no styles.
                AzureVoiceInformation.AzureVoiceStyle = FirstVoice.Styles?.FirstOrDefault()
            End If
        End If

        Dim FoundVoice As Boolean
        For Each VoicesByLocale In Me.AllAzureVoicesByLocale
            For Each Voice In VoicesByLocale.Voices
                If (Voice.Reference.Equals(AzureVoiceInformation.AzureVoiceReference, StringComparison.InvariantCultureIgnoreCase)) Then
                    Me.SelectedAzureVoiceLocale = VoicesByLocale
                    Me.SelectedAzureVoice = Voice
                    FoundVoice = True
                    Exit For
                End If
            Next
            If FoundVoice Then
                Exit For
            End If
        Next
        ' Copies the saved style into the selection even when no voice matched, so the style shown
        ' always mirrors the settings.
        Me.SelectedAzureVoiceStyle = AzureVoiceInformation.AzureVoiceStyle

    End Function

    Private Async Sub DownloadGoogleVoiceInformationButton_Click(sender As Object, e As RoutedEventArgs)
        Await DownloadGoogleVoiceInformationAsync(True)
    End Sub
    Private Async Function DownloadGoogleVoiceInformationAsync(forceRefresh As Boolean) As Task
        Dim GoogleVoiceInformation = Me.StationSettings.AiVoiceLink

        Using Cursor = New WaitCursor

            ' connect with key, grab all the voices
            ' show them by locale in voices
            Dim ResultOfLoadingVoices = Await New GoogleAiVoiceLinkGenerator(Me._MyriadDatabase, Me.StationInfo.FamilySettingsStationId, GoogleVoiceInformation).GetAvailableVoicesAsync(forceRefresh, _MyriadDatabase.DatabaseName, Me.StationId)
            If ResultOfLoadingVoices?.FailOrExceptionMessage > "" Then
                ' Failures are shown only on a forced refresh, which here comes from the button; a
                ' call with forceRefresh False returns quietly.
                If forceRefresh Then
                    Cursor.DisableCursorOverride = True
                    MessageBox.Show($"{ResultOfLoadingVoices.FailOrExceptionMessage()}", GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                End If
                Return
            End If

            ' An empty Google result returns silently, as in the local loader.
            If ResultOfLoadingVoices?.Result Is Nothing Then
                Return
            End If
            Me.AllGoogleVoicesByLocale = ResultOfLoadingVoices.Result
        End Using


        ' Google uses the same culture-based default as the other providers, but stores only the
        ' voice reference and no style.
        If String.IsNullOrWhiteSpace(GoogleVoiceInformation.GoogleVoiceReference) Then
            ' see if we can find a match for current locale
            Dim BestMatchInLanguage As VoicesByLocale = Me.AllGoogleVoicesByLocale.
                Where(Function(v) v.Locale.Equals(System.Threading.Thread.CurrentThread.CurrentCulture.Name, StringComparison.InvariantCultureIgnoreCase)).
                FirstOrDefault()
            If BestMatchInLanguage IsNot Nothing Then
                Dim FirstVoice = BestMatchInLanguage.Voices.FirstOrDefault()
                GoogleVoiceInformation.GoogleVoiceReference = FirstVoice.Reference
            End If
        End If

        Dim FoundVoice As Boolean
        For Each VoicesByLocale In Me.AllGoogleVoicesByLocale
            For Each Voice In VoicesByLocale.Voices
                ' Voice references are compared without regard to case.
                If (Voice.Reference.Equals(GoogleVoiceInformation.GoogleVoiceReference, StringComparison.InvariantCultureIgnoreCase)) Then
                    Me.SelectedGoogleVoiceLocale = VoicesByLocale
                    Me.SelectedGoogleVoice = Voice
                    FoundVoice = True
                    Exit For
                End If
            Next
            If FoundVoice Then
                Exit For
            End If
        Next

    End Function

End Class
