Imports System.Data.SqlClient
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.My.Resources
Imports GaldeLio.MyriadMediaEngineCore6

Partial Public Class MyriadLog

    ''' <summary>
    ''' Writes an hour's items as new rows in one transaction: the hour start keeps index 0 and
    ''' the other items get indexes spread evenly through the hour, in list order. Every item is
    ''' placed under the sequence base of hourDateTimeUtc. With updateTiming the hour's start
    ''' times are worked out afterwards. Raises HoursChangedEvent (HourAdded) on success.
    ''' </summary>
    Private Function AddHourInternal(hourDateTimeUtc As DateTime, logItems As IList(Of LogItem), updateTiming As Boolean, silentMode As Boolean) As Boolean
        If logItems Is Nothing OrElse logItems.Count = 0 Then Return False
        Dim sequenceBase = LogItemSequence.GetSequenceBaseFromUtcDateTime(hourDateTimeUtc)
        Dim spacing = CInt((SequenceLastHourIndex() - SequenceFirstHourIndex()) \ (logItems.Count + 1))
        Dim index = SequenceFirstHourIndex()
        Try
            Using connection As SqlConnection = _MyriadDatabase.GetNewDbConnection(False)
                Using transaction = connection.BeginTransaction
                    For Each item In logItems
                        item.SequenceBase = sequenceBase
                        If item.ItemType = MyriadItemTypes.HourStart Then
                            item.SequenceIndex = HourStartIndex()
                        Else
                            index += spacing
                            item.SequenceIndex = index
                        End If
                        Dim params As New WriteItemParams(item, False, silentMode) With {.RaiseNotifications = False, .InhibitWriteHistory = True, .WriteReason = ILog.ItemChangeTypeEnum.WriteNew}
                        If Not WriteNewItem(connection, transaction, params) Then
                            transaction.Rollback()
                            Return False
                        End If
                    Next
                    transaction.Commit()
                End Using
            End Using
        Catch ex As Exception
            ReportError(String.Format(DatabaseResources.WritingNewLogItem0ToLogText, hourDateTimeUtc.ToLocalTime.ToString("g")), ex, silentMode)
            Return False
        End Try

        If updateTiming Then
            Dim timing As New ILog.UpdateStartTimesStructure With {.StartSequenceBase = sequenceBase, .StartSequenceIndex = 0, .BaseStartDateTimeUtc = hourDateTimeUtc, .UseAutoFadeInfo = True, .WriteTimingChanges = True}
            UpdateHourStartTimes(timing, silentMode)
        End If
        RaiseEvent HoursChangedEvent(Me, New ILog.LogHoursChangedEventArgs(hourDateTimeUtc, hourDateTimeUtc, ILog.HoursChangeTypeEnum.HourAdded))
        Return True
    End Function

    ''' <summary>
    ''' When the hour is the one on air and another machine holds the on-air control, that
    ''' machine works out the hour's timings: listeners are told the hour's timings changed, and
    ''' True is returned so they are not worked out here. Otherwise False.
    ''' </summary>
    Private Function NotifyIfCurrentHourEdited(sequenceBase As Integer) As Boolean
        If _QaeState Is Nothing Then Return False
        Dim hourUtc = LogItemSequence.GetUtcDateTimeFromSequenceBase(sequenceBase)
        If Not _QaeState.CurrentHourDateTimeUtc.Equals(hourUtc) Then Return False
        If _OnAirControl IsNot Nothing AndAlso _OnAirControl.IsController Then Return False
        RaiseEvent HoursChangedEvent(Me, New ILog.LogHoursChangedEventArgs(hourUtc, hourUtc, ILog.HoursChangeTypeEnum.BulkTimingUpdate))
        Return True
    End Function

End Class
