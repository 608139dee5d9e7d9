#If CONFIG <> "DatabaseArchive" Then
Imports GongSolutions.Wpf.DragDrop
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Enums
Imports GaldeLio.Common6.TimeUtils
Imports GaldeLio.MyriadPlayoutCore6.LogControl
Imports GaldeLio.MyriadPlayoutCore6.Enums
Imports GaldeLio.Multimedia6

Imports System.Runtime.CompilerServices
Imports System.Windows.Media.Animation
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.SmoothStream6
Imports GaldeLio.Common6.Messages
Imports GaldeLio.Common6.UI
Imports Telerik.Windows.Controls
Imports GaldeLio.Localisation

Partial Public Class SegueEditor

#Region "Recording of voice track"

    Private Async Sub _Recorder_PositionChangedEvent(sender As MediaRecorderAudio, e As AudioRecorderBase.PositionChangedEventArgs) Handles _Recorder.PositionChangedEvent
        'The recording time includes "pre-roll" (before the point at which recording was started, typically the end of the previous item)
        If Not _StartNewLinkInProgress AndAlso sender.Status <> MediaRecorderAudio.StatusEnum.Idle AndAlso Status <> StatusEnum.Idle AndAlso _RecordingSegueItemIndex >= 0 Then
            Try
                Dim Item = SegueItems(_RecordingSegueItemIndex)
                ' These are read before the timings are recomputed, so the view stays put unless
                ' the check below scrolls it.
                Dim FirstTime = Me.FirstVisibleTime
                Dim VisibleLength = Me.VisibleLength

                If _UseRecorderTiming Then
                    ' For example, an item starting 12 s into the segue with 3 s recorded puts the
                    ' cursor at 15 s.
                    Me.CurrentPosition = Item.StartTimeInSegue + e.RecordedTimeActual
                End If

                'NOTE: Once the recording has started, even if the item has a different specific length (e.g. VTs are often a little under 6 seconds in length),
                '      we set the length of the LogItem used for recording so it matches the actual amount recorded
                '      We only do this when the item's currently running - in other words that recording is active - this prevents fast-forwarding from setting the
                '      length
                If IsTimingEditable AndAlso Item.NextItemStarted = False Then
                    Item.LogItem.ActualLength = e.RecordedTimeActual
                    If IsSplitVoiceTrack Then
                        Item.LogItem.SpecificLength = e.RecordedTimeActual
                    End If
                End If

                ' The drawn length follows the recording even when the logged length is left
                ' unchanged.
                Item.DisplayLength = e.RecordedTimeActual

                'Update the Start/EndTimeInSegue for all items
                Await UpdateSegueItemTimingsAsync(SegueItems.ToList)

                'Update the timing of the segue editor, scroll if the current recording item is no longer in view
                Dim MaxSegueTime = SegueItems.Max(Function(i) i.EndTimeInSegue)
                'Give us a minimum of margin, even if the user has it set to 0
                Dim Margin = TimeSpan.FromSeconds(10)
                If CurrentUser IsNot Nothing Then
                    ' A signed-in user's preference is used when it exceeds the 10-second minimum,
                    ' so a preference of 0 still gives the minimum margin.
                    Margin = TimeSpan.FromSeconds(Math.Max(10, CurrentUser.Preferences.SegEdit.ViewMarginSeconds))
                End If
                If Item.EndTimeInSegue > LastVisibleTime - Margin Then
                    ' Scroll so the item's end sits one margin inside the right edge. For example,
                    ' with 60 s visible, a 10 s margin and the end at 95 s, the view starts at 45
                    ' s and the end shows 10 s before the right edge.
                    FirstTime = Item.EndTimeInSegue - VisibleLength + Margin
                End If

                SetViewTiming(MaxSegueTime, FirstTime, VisibleLength)
                'Update the item_order.user_last_active field in the database every so often to show who's using what SE
                '(s0 other users can see rather than a message that someone else has it open...)
                If DateTime.UtcNow > _RecorderLastTriggeredUserActiveUtc.AddSeconds(5) Then
                    ' The timestamp is set before the update, so the database is written at most
                    ' once every five seconds.
                    _RecorderLastTriggeredUserActiveUtc = DateTime.UtcNow
                    UpdateUserLastActive()
                End If

            Catch ex As ArgumentOutOfRangeException
                'This can get thrown if our time indexing goes wrong on LogItemList
            Catch ex As Exception
            End Try
        End If
    End Sub

#End Region


End Class
#End If
