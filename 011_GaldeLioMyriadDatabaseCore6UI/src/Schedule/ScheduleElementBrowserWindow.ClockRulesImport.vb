' Imports clock rules from an older Myriad v4 SE database that the user picks, turning them into
' rule sets for the current station. The chosen database is opened only to read its description
' and to ask the user to confirm. That connection is closed before the import starts. The import
' is handed to MyriadAutoTrack4.ImportClockRulesFromAutoTrackAsync, and the item list is refreshed
' only if it succeeds.
Imports Dropbox.Api
Imports System.Web
Imports System.Windows
Imports System.Windows.Media.Animation
Imports System.ComponentModel
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.Multimedia6.UI
Imports GaldeLio.MyriadDatabaseCore6.LegacyMyriad4
Imports GaldeLio.MyriadDatabaseCore6.UI.My.Resources
Imports Telerik.Windows.Controls
Imports Telerik.Windows.Controls.GridView
Imports System.Windows.Controls.Primitives
Imports GaldeLio.MyriadDatabaseCore6.ScheduleAffineTiming
Imports GaldeLio.MyriadDatabaseCore6.MyriadServerModules
Imports GaldeLio.CrontabBuilder6
Imports GaldeLio.MyriadDatabaseCore6.UI.Schedule.ScheduleCrontabItems
Imports Telerik.Windows.Controls.Navigation
Imports GaldeLio.MyriadPublicData.Core.ScheduleActivity

Namespace Schedule

Partial Public Class ScheduleElementBrowserWindow
    Inherits Window
    Implements INotifyPropertyChanged



    ''' <summary>
    ''' Being an Async Sub, callers cannot await it, so every failure is handled in the Catch below.
    ''' Early exits use Exit Try to skip the remaining steps.
    ''' </summary>
    Private Async Sub ExecuteImportClockRulesFromAutoTrackAsync()

        ___BRDebug.EnterMethod2(DebugMode.Normal, "")
        ' Editing is disabled in the picker. A blank or whitespace value means nothing was chosen.
        Dim databaseValue As String = SelectDatabaseWindow.Show(Me, _MyriadDatabase.FileLocations.SqlConnectionSettings.ConnectionString, DatabaseDescription.DatabaseTypeEnum.MyriadV4SeDatabase, RuleResources.ImportClockRulesFromMyriadV4SeDatabaseText, New SelectDatabaseParams With {.AllowEditing = False})
        If String.IsNullOrWhiteSpace(databaseValue) Then
            ___BRDebug.ExitMethod2(DebugMode.Normal, "No DB Selected")
            Return
        End If


        Dim _WaitCursor As WaitCursor = Nothing
            Try
                Dim _CancelResult As BooleanResult

                ' This connection is used only for checking. The import below receives only
                ' databaseValue, and End Using closes this connection first.
                Using SqlConnection As SqlClient.SqlConnection = Await _MyriadDatabase.FileLocations.SqlConnectionSettings.GetDatabaseConnectionAsync(databaseValue, False)
                    'Read DBINfo
                    Dim _Databases As List(Of DatabaseDescription) = Await Databases.ReadDatabaseDescriptionsAsync(SqlConnection, Nothing, False)
                    ' No database description means the selection is not a usable v4 database.
                    ' Exit Try leaves the Using block, which closes the connection, and skips the
                    ' import.
                    If _Databases Is Nothing OrElse _Databases.Count = 0 Then
                        MessageBox.Show(String.Format(DatabaseResources.DatabaseValueNotValidMyriadPlayoutV4DatabaseSoCannotBeImportedFromText, databaseValue), ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
                        ___BRDebug.ExitMethod2(DebugMode.Normal, "No DBInfo")
                        Exit Try
                    End If


                    ' No is the default button. The first description names the source, and vbLf
                    ' is passed as a format argument for line breaks.
                    If MessageBox.Show(String.Format(RuleResources.AreYouSureYouWantToImportAllClockRulesSetsFromValueEachAutotrackClockRulesSetWillBeMergedWithCopyAutotrackDefaultGlobalRulesSavedAsNewStationRulesSetText, _Databases.FirstOrDefault.Description, vbLf), ___BRGeneral.GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then
                        ___BRDebug.ExitMethod2(DebugMode.Normal, "user cancelled")
                        Exit Try
                    End If
                End Using
                ' The cursor is created only after the dialogs, so they appear with the normal
                ' cursor.
                _WaitCursor = New WaitCursor
                _CancelResult = Await MyriadAutoTrack4.ImportClockRulesFromAutoTrackAsync(_MyriadDatabase, _StationInfo.FamilyStationId, _SchedulePlusFeaturesEnabled, databaseValue, False)

                ' A Nothing result gives a Nothing string, which compares equal to "", so nothing
                ' is shown. A message is shown even when Result is True.
                If _CancelResult?.FailOrExceptionMessage > "" Then
                    MessageBox.Show($"{_CancelResult.FailOrExceptionMessage}", ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
                End If
                ' A missing result counts as a failure, the same as a False result.
                If _CancelResult Is Nothing OrElse _CancelResult.Result = False Then
                    _WaitCursor.Dispose()
                    _WaitCursor = Nothing
                    ___BRDebug.ExitMethod2(DebugMode.Normal, "failed")
                    Exit Try
                End If
                ' This is called without Await, so the lines after it do not wait for the refresh.
                RefreshItemsAsync()
                _WaitCursor.Dispose()
                _WaitCursor = Nothing
                MessageBox.Show(RuleResources.AllValidClockRulesHaveBeenSuccessfullyImportedAsNewStationRulesText, ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Information)
                ___BRDebug.ExitMethod2(DebugMode.Normal, "Success")
            Catch ex As Exception
                ' The cursor is still Nothing if the error happened before the import started.
                If _WaitCursor IsNot Nothing Then _WaitCursor.Dispose()
                ___BRDebug.ReportError(DatabaseResources.ReadingBasicInformationFromSelectedDatabaseText, ex, False)
                ___BRDebug.ExitMethod2(DebugMode.Normal, "")
            End Try


    End Sub
End Class
End Namespace
