' Exports the log items currently selected in the log view to a file, then may offer to show that
' file in Explorer. The selection bounds are put in log order, the items between them are read
' from the log, and the export helper writes them and returns the path it used. That path then
' decides whether the Explorer prompt runs, together with a user preference.
Imports System.ComponentModel
Imports System.Windows.Controls.Primitives
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.MediaEngine6
Imports GaldeLio.MediaEngine6.Shell
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports System.Runtime.CompilerServices
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadCore6.Timeline
Imports GaldeLio.MyriadDatabaseCore6.BrcpHelpers
Imports GaldeLio.MyriadDatabaseCore6.BrcpHelpers.SentItemsManager
Imports GaldeLio.Multimedia6.Operations
Imports GaldeLio.MyriadMediaEngineCore6.Preview
Imports GaldeLio.MyriadMediaEngineCore6.Shell
Imports GaldeLio.MyriadMediaEngineCore6.UI.Preview
Imports System.Windows.Media.Animation
Imports GaldeLio.MyriadCore6.Containers
Imports GaldeLio.MyriadDatabaseCore6.BrcpClient
Imports GaldeLio.MyriadDatabaseCore6.BrcpHelpers.Displayable
Imports GaldeLio.MyriadDatabaseCore6.BrcpHelpers.Serializables
Imports GaldeLio.MyriadDatabaseCore6.TimeZoneInfo
Imports GaldeLio.MyriadMediaEngineCore6.Helpers
Imports GaldeLio.MyriadPlayoutCore6.UI.Helpers.Utility
Imports GaldeLio.MyriadPlayoutCore6.Engine
Imports GaldeLio.MyriadCommerce6
Imports GaldeLio.MyriadPlayoutCore6.Shell
Imports System.Diagnostics
Imports GaldeLio.MyriadDatabaseCore6.Plugins
Imports System.Windows
Imports GaldeLio.AudioMonitorCore6.vt
Imports GaldeLio.MediaEngine6.Messages
Imports System.ComponentModel.DataAnnotations
Imports GaldeLio.MyriadPlayoutCore6.Helpers.General
Imports GaldeLio.SmoothStream6.NetCoreMonitor
Imports GaldeLio.MyriadPlayoutCore6.UI.Preview2.HistoryCartWall

Partial Public Class LogView
    Inherits System.Windows.Controls.UserControl
    Implements INotifyPropertyChanged, GongSolutions.Wpf.DragDrop.IDragSource, GongSolutions.Wpf.DragDrop.IDropTarget, IRowReorderBehaviorDropHandler, IViewTileSmartInfoSource, IViewTileDatabase, IViewTileDatabaseBasic, IViewTileStation, IViewRibbon, IViewTilePlayout, IViewTileEngine, IViewTileQae, IViewTileHardware, IViewTileDirectory, IViewTileReplication, IViewTileScheduledLog, IViewTileNotification, IViewTilePreferences, IJogable


    ''' <summary>
    ''' Being Async Sub, it returns to its caller at the Await, and the prompt runs only after the
    ''' export has finished.
    ''' </summary>
    Private Async Sub ExecuteExportSelection()
        ' Records a metrics event with how the command was invoked, which is worked out from the
        ' current stack trace, and the active display mode.
        Me.MetricsWatcher.TrackEvent("ExportSelection", New Dictionary(Of String, String) From {{"callerType", DbCoreUIShared.GetDelegateCommandCallerType(New StackTrace).ToString}, {"advancedLogDisplayMode", Me.AdvancedLogDisplayMode.ToString}}, Nothing)
        Dim startSequence As LogItemSequence = Me.SelectionStartItemSequence
        Dim endSequence As LogItemSequence = Me.SelectionEndItemSequence
        ' A selection dragged upwards has its start after its end, so the bounds are swapped to
        ' make ReadItems always get the earlier sequence first.
        If startSequence.IsAfter(endSequence) Then
            'selection upwards
            startSequence = Me.SelectionEndItemSequence
            endSequence = Me.SelectionStartItemSequence
        End If
        Dim fileName As String = ""
        Dim itemsSelection As LogItems = Me._Log.ReadItems(startSequence, endSequence, LogItemAdditionalInfoEnum.All, "", False)

        ' The export gets an empty file name, and the path actually written comes back as its
        ' result.
        Dim result As String = Await Me.ExportLogItemsToFileAsync(itemsSelection, fileName, ScheduledLogFile.SaveLogFileTypeEnum.Default)
        fileName = result

        ' In VB string comparison Nothing counts as empty, so both an empty and a Nothing result
        ' skip the prompt.
        If fileName > "" Then
            ' If the user, preferences or media item settings are Nothing, the chain gives
            ' Nothing, which If treats as False.
            If Me._CurrentUser?.Preferences?.MediaItems?.PromptShowInExplorerAfterExport Then
                ' The message takes the file path, a line break and the question text, and No is
                ' the default button.
                If MessageBox.Show(String.Format(My.Resources.PlayoutStringResources.SelectedLogItemsHaveBeenExportedTo0112Text, fileName, vbCrLf, My.Resources.PlayoutStringResources.DoYouWantToSeeInExplorerQuestionText), GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.Yes Then
                    ' Any failure to launch Explorer is ignored, and the export has already
                    ' completed at this point.
                    Try
                        'Select the file in Explorer
                        Process.Start("explorer.exe", "/select,""" & fileName & """")
                    Catch ex As Exception
                    End Try

                End If
            End If
        End If
    End Sub


End Class
