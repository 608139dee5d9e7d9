' Handles the log's hours-changed notification for this view by refreshing the display only when
' the change can touch the cached sequence items. The cache is read under its lock, and the
' refresh is awaited after the lock is released.
Imports System.Windows.Threading
Imports System.Data.Common
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI

Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.DebugTasks
Imports GaldeLio.MyriadDatabaseCore6.TimeAndDate
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadDatabaseCore6.UI.Converters

Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.Multimedia6.UI

Imports Telerik.Windows.Controls
Imports Telerik.Windows.Controls.GridView
Imports Telerik.Windows.Documents
Imports Telerik.Windows.Controls.Primitives
Imports GaldeLio.MyriadCore6

Imports GongSolutions.Wpf.DragDrop
Imports System.Windows
Imports System.Windows.Controls

Partial Public Class LogView
    Inherits System.Windows.Controls.UserControl

    Private Async Sub _Log_HoursChangedEvent(sender As ILog, e As ILog.LogHoursChangedEventArgs) Handles _Log.HoursChangedEvent
        ___BRDebug.EnterMethod2(DebugMode.Verbose, $"e:{e}", NameOf(_Log_HoursChangedEvent))
        ' Change types not listed here do nothing; every listed type, including Any, goes through
        ' the same range check.
        Select Case e.ChangeType
            Case ILog.HoursChangeTypeEnum.Reallocate,
                ILog.HoursChangeTypeEnum.HoursAdded,
                ILog.HoursChangeTypeEnum.ReallocatedAfterHoursRemoved,
                ILog.HoursChangeTypeEnum.AutoAddHoursEvent,
                ILog.HoursChangeTypeEnum.UserAddHours,
                ILog.HoursChangeTypeEnum.HoursRemoved,
                ILog.HoursChangeTypeEnum.Undo,
                ILog.HoursChangeTypeEnum.Any
                SyncLock _CurrentSequenceLogDisplayItemsLock
                    ' A missing or empty cache skips the range check, so the display is always
                    ' refreshed.
                    If _CurrentSequenceLogDisplayItems IsNot Nothing Then
                        Dim displayItems As LogItems = _CurrentSequenceLogDisplayItems
                        If displayItems.Count > 0 Then
                            ' The first and last items' base times are treated as the cache
                            ' bounds. For example, with a cache from 10:00 to 14:00 UTC, a change
                            ' from 15:00 to 16:00 is skipped, while a change from 08:00 to 11:00
                            ' overlaps and forces a refresh.
                            If (e.EndHourUtc < displayItems.First.SequenceBaseDateTimeUtc) OrElse
                               (e.StartHourUtc > displayItems.Last.SequenceBaseDateTimeUtc) Then
                                ___BRDebug.ExitMethod2(DebugMode.Verbose, $"hour not in display cache: first:{displayItems.First.SequenceBaseDateTimeUtc}-{displayItems.Last.SequenceBaseDateTimeUtc}", NameOf(_Log_HoursChangedEvent))
                                Exit Sub    ' ignore 
                            End If
                        End If
                        displayItems = Nothing
                    End If
                End SyncLock
                ' This runs outside the SyncLock because Visual Basic does not allow Await inside
                ' one.
                Await RefreshDisplayAsync()
        End Select
        ___BRDebug.ExitMethod2(DebugMode.Verbose, $"", NameOf(_Log_HoursChangedEvent))
    End Sub

End Class
