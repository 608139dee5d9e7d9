' Copies station-level attributes from a source station to a list of destination stations, then
' can also copy per-item attributes and scheduling for songs, winners and sweepers. The method
' reads the source attributes once and writes them to each destination over one connection. It
' then searches the source station's media and writes each item's attributes and scheduling inside
' a single transaction, which is committed only after every item. When a ProgressClass is
' supplied, progress moves through a separate action for each phase, and message boxes appear only
' when silentMode is off.
Option Strict Off

Imports System.Data.SqlClient
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.MyriadMediaEngineCore6

Partial Public Class DbCoreShared

#Region "Methods"
    ''' <summary>
    ''' Returns False for missing input, a failed write or an exception. Returns True otherwise,
    ''' including when the source station has no attributes to copy.
    ''' </summary>
    Public Shared Async Function CopyAttributesToStationAsync(database As MyriadDatabase, sourceStation As StationInfo, destStations As List(Of StationInfo), copyMediaAttributes As Boolean, multiProgress As ProgressClass, silentMode As Boolean) As Task(Of Boolean)
        Debug.EnterMethod()

        If database Is Nothing Then
            Debug.ExitMethod("No DB object")
            Return False
        End If

        If sourceStation Is Nothing Then
            Debug.ExitMethod("No source Station")
            Return False
        End If

        If destStations Is Nothing OrElse destStations.Count = 0 Then
            Debug.ExitMethod("No dest Stations")
            Return False
        End If

        Dim tmpDb = database

        If multiProgress IsNot Nothing Then
            multiProgress.CurrentActionCaption = String.Format(My.Resources.DatabaseResources.ReadingAttributesFromValueText, sourceStation.StationName)
        End If
        ' The same list is used for every destination, so the source is read only once.
        Dim allItemsAttributes = Await tmpDb.ReadStationAttributesAsync(sourceStation.StationId, -1, -1, silentMode)
        If allItemsAttributes Is Nothing OrElse allItemsAttributes.Count = 0 Then
            If Not silentMode Then MessageBox.Show(My.Resources.DatabaseResources.ThereAreNoCategoriesOrOtherAttributesSetInSourceStationSoThereNothingToCopyText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
            If multiProgress IsNot Nothing Then multiProgress.CurrentActionSuccess = ProgressItem.SuccessEnum.Failure
            Debug.ExitMethod(My.Resources.DatabaseResources.NoAttributesFoundText)
            ' An empty source counts as finished rather than as an error: the caller gets True,
            ' while the progress action is marked Failure.
            Return True
        End If

        Try
            Using conn = Await tmpDb.GetNewDbConnectionAsync(False)
                For Each station In destStations
                    ' The destination list may contain the source station, so that station is
                    ' skipped here.
                    If station.StationId = sourceStation.StationId Then
                        Continue For
                    End If

                    If multiProgress IsNot Nothing Then
                        multiProgress.CurrentActionCaption = String.Format(My.Resources.DatabaseResources.CopyingAttributesDetailsToValueText, station.StationName)
                    End If

                    For attribNum As Integer = 0 To allItemsAttributes.Count - 1
                        If multiProgress IsNot Nothing Then
                            ' Progress is the share of attributes done before the current one.
                            ' With 4 attributes it shows 0, 25, 50 and 75, and reaches 100 only
                            ' after the loop.
                            multiProgress.CurrentActionProgress = 100.0# * (CDbl(attribNum) / CDbl(allItemsAttributes.Count))
                        End If

                        Dim stationAttrib As StationAttribute = allItemsAttributes(attribNum)
                        ' The same StationAttribute objects are retargeted for each destination.
                        ' Each one is written straight away, so every write sees the current
                        ' destination ID.
                        stationAttrib.StationId = station.StationId

                        ' No transaction covers this phase, so attributes already written to
                        ' earlier destinations stay in place when a later write fails.
                        If Not tmpDb.WriteStationAttributeByCn(conn, stationAttrib, silentMode) Then
                            If multiProgress IsNot Nothing Then multiProgress.CurrentActionSuccess = ProgressItem.SuccessEnum.Failure
                            Debug.ExitMethod("Failed to write attribute")
                            Return False
                        End If
                    Next
                Next

                ' The last-modified date is stamped once, after all destinations, and before the
                ' media phase. It is therefore set even if the media copy fails later.
                tmpDb.WriteStationAttributesLastModifiedDate(Date.UtcNow)

                If Not copyMediaAttributes Then
                    ' Exit Try jumps past the Catch block to the final Return True.
                    Exit Try
                End If

                If multiProgress IsNot Nothing Then
                    If destStations.Count > 1 Then
                        multiProgress.CurrentActionCaption = My.Resources.DatabaseResources.CopyingAttributeDetailsToAllStationsText
                    End If
                    multiProgress.CurrentActionProgress = 100.0#
                    multiProgress.CurrentActionSuccess = ProgressItem.SuccessEnum.Success
                    multiProgress.AddAction(My.Resources.DatabaseResources.CopyingMediaItemsAttributesText)
                    multiProgress.CurrentActionCaption = My.Resources.DatabaseResources.ReadingMediaItemsText
                End If

                Dim params As New SearchMediaParams()
                params.StationId = sourceStation.StationId
                ' Using the source as both the search station and the attributes station loads
                ' every item with the source's attributes. Bypassing date and hour restrictions
                ' keeps any item from being filtered out by time.
                params.AttributesStationId = sourceStation.StationId
                params.AdditionalInfo = MyriadCore6.MediaItemAdditionalInfoEnum.LoadItemAttributes Or MyriadCore6.MediaItemAdditionalInfoEnum.LoadItemSchedulingBasic
                params.BypassDateHourRestrictions = True
                params.ForceItemTypes = New List(Of MyriadCore6.MediaItemTypes) From {MyriadCore6.MediaItemTypes.Song, MyriadCore6.MediaItemTypes.Winner, MyriadCore6.MediaItemTypes.Sweeper}

                Dim tmpResults = Await tmpDb.Media.SearchMediaAsync(params)

                If tmpResults Is Nothing OrElse tmpResults.Items Is Nothing OrElse Not tmpResults.Items.HasItems Then
                    Exit Try
                End If

                If multiProgress IsNot Nothing Then
                    multiProgress.CurrentActionProgress = 100.0#
                    multiProgress.CurrentActionSuccess = ProgressItem.SuccessEnum.Success
                    multiProgress.AddAction(My.Resources.DatabaseResources.CopyingMediaItemAttributesText)
                End If

                Dim updatedMediaItems As New List(Of MediaItem)

                ' Every attribute and scheduling write for media shares this transaction, so a
                ' failed attribute write rolls back all items, not only the current one.
                Using sqlTrans As SqlTransaction = conn.BeginTransaction

                    For mediaNum As Integer = 0 To tmpResults.Items.Count - 1
                        If multiProgress IsNot Nothing Then
                            multiProgress.CurrentActionProgress = 100.0# * (CDbl(mediaNum) / CDbl(tmpResults.Items.Count))
                        End If

                        Dim mediaItem As MediaItem = tmpResults.Items(mediaNum)

                        ' This is Nothing when the item or its attributes are missing. The
                        ' attribute step is then skipped, but scheduling is still copied below.
                        Dim attribs As List(Of ItemAttribute) = mediaItem?.ItemAttributes?.ToList

                        Dim updateSuccessful As Boolean = False

                        Dim schedulingUpdated As Boolean = False

                        For Each station In destStations
                            If attribs IsNot Nothing AndAlso attribs.Count > 0 Then
                                If station.StationId = sourceStation.StationId Then
                                    Continue For
                                End If

                                'Set station ID of this attributes list to the new station
                                For Each attrib In attribs
                                    attrib.StationId = station.StationId
                                Next

                                ' The schedule-enabled flag comes from the source station's
                                ' scheduling, and defaults to enabled when the source has none.
                                Dim tmpScheduling = mediaItem.GetScheduling(sourceStation.StationId, False)
                                Dim blnScheduleEnabled = True
                                If tmpScheduling IsNot Nothing Then blnScheduleEnabled = Not tmpScheduling.SchedulingInhibited

                                Dim blnWriteSuccess = Await tmpDb.Media.WriteItemAttributesAsync(mediaItem.MediaId, station.StationId, mediaItem.ItemType, attribs, blnScheduleEnabled, conn, sqlTrans, silentMode)

                                If Not blnWriteSuccess Then
                                    sqlTrans.Rollback()
                                    Debug.ExitMethod("Failed to write media item attributes")
                                    Return False
                                End If

                                updateSuccessful = True
                            End If

                            'Check whether need to update scheduling
                            Dim tmpItemScheduling As MediaItemScheduling = Nothing
                            ' This block runs for every destination, whether or not the item has
                            ' attributes. Any existing entry under the destination key is removed
                            ' first, so the Add below does not meet an existing key.
                            If mediaItem.ItemScheduling IsNot Nothing AndAlso mediaItem?.ItemScheduling?.TryGetValue(sourceStation.StationId, tmpItemScheduling) Then
                                mediaItem.ItemScheduling.Remove(station.StationId)

                                Dim newScheduling = New MediaItemScheduling()
                                ' Cloning through a GetXml/SetXml round trip gives the destination
                                ' its own scheduling object instead of sharing the source's.
                                newScheduling.SetXml(tmpItemScheduling.GetXml)
                                newScheduling.StationId = station.StationId

                                mediaItem.ItemScheduling.Add(station.StationId, newScheduling)

                                schedulingUpdated = True
                            End If
                        Next

                        ' Scheduling is written once per item, after all destinations, inside the
                        ' same transaction. Its result is not checked.
                        If schedulingUpdated Then tmpDb.Media.WriteItemSchedulingInternal(mediaItem, conn, sqlTrans, silentMode) 'Write scheduling

                        If updateSuccessful OrElse schedulingUpdated Then
                            updatedMediaItems.Add(mediaItem)
                        End If
                    Next

                    ' The commit happens only after every item has been processed.
                    sqlTrans.Commit()

                    For Each updatedItem In updatedMediaItems
                        ' Last-updated stamps are written after the commit and outside the
                        ' transaction, one for each item whose attributes or scheduling changed.
                        Await tmpDb.Media.WriteItemLastUpdatedAsync(updatedItem.MediaId, Date.UtcNow, silentMode)
                    Next

                    If multiProgress IsNot Nothing Then
                        multiProgress.CurrentActionProgress = 100.0#
                        multiProgress.CurrentActionSuccess = ProgressItem.SuccessEnum.Success
                    End If
                End Using
            End Using
        Catch ex As Exception
            ' Any exception ends up here, including a failed connection or search. The caller gets
            ' False, and the Using blocks dispose of the connection and of any uncommitted
            ' transaction.
            ReportError(My.Resources.DatabaseResources.GettingConnectionToDatabaseToCopyMediaItemAttributesText, ex, silentMode)
            Debug.ExitMethod("Failed")
            Return False
        End Try

        tmpDb = Nothing

        Debug.ExitMethod()
        Return True
    End Function

#End Region

End Class
