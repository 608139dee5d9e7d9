' Writes log items into the [Log] table and records scheduled-log actions in the database history.
' GetInsertCommand builds a parameterised INSERT that also returns the new identity, and
' AddParamsToLogCommand attaches every parameter with a placeholder value. SetValuesIntoLogCommand
' then overwrites those parameters by name from a LogItem, so it must run on a command already
' given the matching parameter set. PrvReplaceItemWithItems swaps one log entry for several by
' reusing its sequence slot and spacing the rest before the next entry. The history overloads all
' end in _MyriadDatabase.LogActionToHistory, and they do nothing when no database is attached.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Text
Imports System.Transactions

Imports Newtonsoft.Json
Imports Quartz

Imports GaldeLio.Common6
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.SmoothStream6
Imports GaldeLio.MyriadPublicData.Core
Imports GaldeLio.MyriadMediaEngineCore6

Partial Public Class MyriadLog
    Implements ILog, INotifyPropertyChanged

#Region "Fields"
    ''' <summary>
    ''' Backing field for AutoScheduleActive, changed only through its Friend setter so that change
    ''' notifications are raised.
    ''' </summary>
    Private _AutoScheduleActive As Boolean
#End Region 'Fields

#Region "Commands"

    ''' <summary>
    ''' Returns Nothing rather than throwing when no connection is given. The command it returns has
    ''' its text and full parameter set, but every value is still a placeholder until
    ''' SetValuesIntoLogCommand fills it.
    ''' </summary>
    Private Function GetInsertCommand(connection As SqlClient.SqlConnection, transaction As SqlClient.SqlTransaction) As SqlCommand

        If connection Is Nothing Then
            Return Nothing
        End If

        ' An XML literal serves as a multi-line string. The column list and the VALUES list must
        ' keep the same count and order, and each @name needs a parameter of the same name from
        ' AddParamsToLogCommand.
        Dim xi = <xml>INSERT INTO [Log]
                                   ([StationId]
                                   ,[SequenceBase],[SequenceIndex]
                                   ,[ItemType]
                                   ,[ItemStatus]
                                   ,[ItemFlags]
                                   ,[OriginalItemFlags]
                                   ,[CreatedDateUtc]
                                   ,[LastModifiedDateUtc]
                                   ,[EstimatedStartDateUtc]
                                   ,[PlayingLocation],[PlayingState]
                                   ,[PlayedDateUtc],[PlayedLength],[PlayedLocation]
                                   ,[ReferenceDateUtc]
                                   ,[ReferenceLength],[ActualLength],[SpecificLength]
                                   ,[ItemReference]
                                   ,[ExtSchedulerReference]
                                   ,[MediaId]
                                   ,[MediaExternalReference]
                                   ,[ItemNumber]
                                   ,[ItemTitle],[ItemTitleId]
                                   ,[ArtistName1],[ArtistId1]
                                   ,[ArtistName2],[ArtistId2]
                                   ,[ArtistName3],[ArtistId3]
                                   ,[AlbumTitle],[AlbumId]
                                   ,[ChainType]
                                   ,[Information1],[Information2],[Information3],[Information4],[Information5],[Information6]
                                   ,[InformationString1],[InformationString2],[InformationString3],[InformationString4],[InformationString5],[InformationString6]
                                   ,[Settings]
                                   ,[SchedulerSettings]
                                   ,[StartOffset],[ExtroOffset]
                                   ,[VolumePoints]
                                   ,[EndTriggers]
                                   ,[AutoTrimMode],[AutoTrim],[AutoTrimPlayRate]
                                   ,[LastEditLocationId],[LastMajorEditAction]
                                   ,[FailureCode])
                                VALUES
                                   (@StationId
                                   ,@SequenceBase
                                   ,@SequenceIndex
                                   ,@ItemType
                                   ,@ItemStatus
                                   ,@ItemFlags
                                   ,@OriginalItemFlags
                                   ,@CreatedDateUtc
                                   ,@LastModifiedDateUtc
                                   ,@EstimatedStartDateUtc
                                   ,@PlayingLocation,@PlayingState
                                   ,@PlayedDateUtc,@PlayedLength,@PlayedLocation
                                   ,@ReferenceDateUtc
                                   ,@ReferenceLength,@ActualLength,@SpecificLength
                                   ,@ItemReference
                                   ,@ExtSchedulerReference
                                   ,@MediaId
                                   ,@MediaExternalReference
                                   ,@ItemNumber
                                   ,@ItemTitle,@ItemTitleId
                                   ,@ArtistName1,@ArtistId1
                                   ,@ArtistName2,@ArtistId2
                                   ,@ArtistName3,@ArtistId3
                                   ,@AlbumTitle,@AlbumId
                                   ,@ChainType
                                   ,@Information1,@Information2,@Information3,@Information4,@Information5,@Information6
                                   ,@InformationString1,@InformationString2,@InformationString3,@InformationString4,@InformationString5,@InformationString6
                                   ,@Settings
                                   ,@SchedulerSettings
                                   ,@StartOffset,@ExtroOffset
                                   ,@VolumePoints
                                   ,@EndTriggers
                                   ,@AutoTrimMode,@AutoTrim,@AutoTrimPlayRate
                                   ,@LastEditLocationId,@LastMajorEditAction
                                   ,@FailureCode)
                        </xml>
        ' Removing each pair of spaces collapses the literal's indentation while keeping single
        ' spaces. For example, a run of five spaces leaves one, and the names themselves contain
        ' no double spaces to damage.
        Dim sqlString = xi.Value.Replace("  ", "")
        ' ProcessSqlString runs before the BEGIN/END wrapper is added, so the wrapper text is not
        ' passed through it.
        sqlString = ProcessSqlString(sqlString)
        ' SCOPE_IDENTITY returns the identity generated by this INSERT in the same scope. The
        ' batch therefore yields the new row's key as a single int value.
        sqlString = "BEGIN " & sqlString & " SELECT CAST(SCOPE_IDENTITY() AS int) END"

        Dim cmd As SqlClient.SqlCommand
        ' When the connection has a pending local transaction, ADO.NET requires the command to
        ' carry it, so the transaction is attached whenever one is supplied.
        If transaction Is Nothing Then
            cmd = New SqlClient.SqlCommand(sqlString, connection)
        Else
            cmd = New SqlClient.SqlCommand(sqlString, connection, transaction)
        End If

        ' The full set is needed (False) because the INSERT text names every column, including
        ' those left out for display-only items.
        AddParamsToLogCommand(cmd, False)

        Return cmd

    End Function

    ''' <summary>
    ''' add the parameters to the log command ready for input
    ''' </summary>
    Private Function AddParamsToLogCommand(logCommand As SqlClient.SqlCommand, isDisplayItemOnly As Boolean) As Boolean
        ' isDisplayItemOnly removes about 20 of 60 params

        If logCommand Is Nothing Then
            ' A missing command is reported as False instead of raising an error.
            Return False
        End If

        ' Values set here are only placeholders that SetValuesIntoLogCommand overwrites.
        ' OriginalItemFlags and AlbumTitle/AlbumId are never assigned there, so an insert keeps
        ' these defaults: 0 and NULL.
        With logCommand.Parameters
            .Add("@StationId", SqlDbType.Int).Value = 0
            .Add("@SequenceBase", SqlDbType.Int).Value = 0
            .Add("@SequenceIndex", SqlDbType.Int).Value = 0
            .Add("@ItemType", SqlDbType.Int).Value = 0
            .Add("@ItemStatus", SqlDbType.Int).Value = 0
            .Add("@ItemFlags", SqlDbType.Int).Value = 0
            ' Each field that is only added when isDisplayItemOnly is False is also skipped by
            ' SetValuesIntoLogCommand when the item's IsDisplayItemOnly is True. The flag used
            ' here must therefore match the item, or a lookup by name fails on a missing
            ' parameter.
            If Not isDisplayItemOnly Then
                .Add("@OriginalItemFlags", SqlDbType.Int).Value = 0
            End If
            ' These timestamps record when the parameters were created. SetValuesIntoLogCommand
            ' replaces them with the item's own dates.
            .Add("@CreatedDateUtc", SqlDbType.DateTime).Value = DateTime.UtcNow
            .Add("@LastModifiedDateUtc", SqlDbType.DateTime).Value = DateTime.UtcNow
            ' No value is given here, so @EstimatedStartDateUtc must be set before the command
            ' runs; SetValuesIntoLogCommand always sets it.
            .Add("@EstimatedStartDateUtc", SqlDbType.DateTime2)
            .Add("@PlayingLocation", SqlDbType.Int).Value = 0
            .Add("@PlayingState", SqlDbType.Int).Value = 0
            .Add("@PlayedDateUtc", SqlDbType.DateTime2).Value = DBNull.Value
            .Add("@PlayedLength", SqlDbType.Float).Value = DBNull.Value
            .Add("@PlayedLocation", SqlDbType.Int).Value = DBNull.Value
            .Add("@ReferenceDateUtc", SqlDbType.DateTime2).Value = DBNull.Value
            If Not isDisplayItemOnly Then
                .Add("@ReferenceLength", SqlDbType.Float).Value = 0
            End If
            .Add("@ActualLength", SqlDbType.Float).Value = 0
            .Add("@SpecificLength", SqlDbType.Float).Value = DBNull.Value
            .Add("@ItemReference", SqlDbType.NVarChar, 255).Value = DBNull.Value
            .Add("@ExtSchedulerReference", SqlDbType.NVarChar, 255).Value = DBNull.Value
            .Add("@MediaId", SqlDbType.Int).Value = DBNull.Value
            If Not isDisplayItemOnly Then
                .Add("@MediaExternalReference", SqlDbType.NVarChar, 255).Value = DBNull.Value
                .Add("@ItemNumber", SqlDbType.Int).Value = DBNull.Value
            End If
            .Add("@ItemTitle", SqlDbType.NVarChar, 255).Value = DBNull.Value
            If Not isDisplayItemOnly Then
                .Add("@ItemTitleId", SqlDbType.Int).Value = DBNull.Value
            End If
            .Add("@ArtistName1", SqlDbType.NVarChar, 255).Value = DBNull.Value
            If Not isDisplayItemOnly Then
                .Add("@ArtistId1", SqlDbType.Int).Value = DBNull.Value
            End If
            .Add("@ArtistName2", SqlDbType.NVarChar, 255).Value = DBNull.Value
            If Not isDisplayItemOnly Then
                .Add("@ArtistId2", SqlDbType.Int).Value = DBNull.Value
            End If
            .Add("@ArtistName3", SqlDbType.NVarChar, 255).Value = DBNull.Value
            If Not isDisplayItemOnly Then
                .Add("@ArtistId3", SqlDbType.Int).Value = DBNull.Value
            End If
            If Not isDisplayItemOnly Then
                .Add("@AlbumTitle", SqlDbType.NVarChar, 255).Value = DBNull.Value
                .Add("@AlbumId", SqlDbType.Int).Value = DBNull.Value
            End If
            .Add("@ChainType", SqlDbType.Int).Value = DBNull.Value
            .Add("@Information1", SqlDbType.Real).Value = DBNull.Value
            .Add("@Information2", SqlDbType.Real).Value = DBNull.Value
            If Not isDisplayItemOnly Then
                .Add("@Information3", SqlDbType.Real).Value = DBNull.Value
                .Add("@Information4", SqlDbType.Real).Value = DBNull.Value
                .Add("@Information5", SqlDbType.Real).Value = DBNull.Value
                .Add("@Information6", SqlDbType.Real).Value = DBNull.Value
            End If
            .Add("@InformationString1", SqlDbType.NVarChar).Value = DBNull.Value
            .Add("@InformationString2", SqlDbType.NVarChar).Value = DBNull.Value
            If Not isDisplayItemOnly Then
                .Add("@InformationString3", SqlDbType.NVarChar).Value = DBNull.Value
                .Add("@InformationString4", SqlDbType.NVarChar).Value = DBNull.Value
                .Add("@InformationString5", SqlDbType.NVarChar).Value = DBNull.Value
                .Add("@InformationString6", SqlDbType.NVarChar).Value = DBNull.Value
            End If
            .Add("@Settings", SqlDbType.NVarChar).Value = DBNull.Value
            .Add("@SchedulerSettings", SqlDbType.NVarChar).Value = DBNull.Value
            .Add("@StartOffset", SqlDbType.Float).Value = DBNull.Value
            .Add("@ExtroOffset", SqlDbType.Float).Value = DBNull.Value
            .Add("@VolumePoints", SqlDbType.VarChar).Value = DBNull.Value
            If Not isDisplayItemOnly Then
                .Add("@EndTriggers", SqlDbType.VarChar).Value = DBNull.Value
            End If
            .Add("@AutoTrimMode", SqlDbType.Int).Value = DBNull.Value
            .Add("@AutoTrim", SqlDbType.Float).Value = DBNull.Value
            .Add("@AutoTrimPlayRate", SqlDbType.Float).Value = DBNull.Value
            If Not isDisplayItemOnly Then
                .Add("@LastEditLocationId", SqlDbType.Int).Value = DBNull.Value
                .Add("@LastMajorEditAction", SqlDbType.Int).Value = DBNull.Value
            End If
            .Add("@FailureCode", SqlDbType.Int).Value = DBNull.Value
        End With

        ' True means the parameters were added; it does not check anything against the SQL text.
        Return True

    End Function

    ''' <summary>
    ''' add values to the params in the log command
    ''' </summary>
    Private Function SetValuesIntoLogCommand(logItem As LogItem, logCommand As SqlClient.SqlCommand, includeReference As Boolean) As Boolean

        ' ReferenceDateUtc is null if not set

        If logCommand Is Nothing Then
            ' A missing command gives False, and in that case the logItem is left unchanged.
            Return False
        End If

        With logCommand.Parameters
            ' @Reference is not among the parameters AddParamsToLogCommand adds. Whoever passes
            ' includeReference as True must have added it to the command first.
            If includeReference Then
                .Item("@Reference").Value = logItem.Reference
            End If
            ' StationId is always written as 0, whatever the item holds.
            .Item("@StationId").Value = 0
            .Item("@SequenceBase").Value = logItem.SequenceBase
            .Item("@SequenceIndex").Value = logItem.SequenceIndex
            .Item("@ItemType").Value = logItem.ItemType
            .Item("@ItemStatus").Value = logItem.ItemStatus
            .Item("@ItemFlags").Value = logItem.ItemFlags
            ' A default (unset) date is first written back onto the item as local now and only
            ' then converted to UTC. As a result, the item itself is changed by this call.
            If logItem.CreatedDateTime = Nothing Then
                logItem.CreatedDateTime = Date.Now
            End If
            .Item("@CreatedDateUtc").Value = logItem.CreatedDateTime.ToUniversalTime
            If logItem.LastModifiedDateTime = Nothing Then
                logItem.LastModifiedDateTime = Date.Now
            End If
            .Item("@LastModifiedDateUtc").Value = logItem.LastModifiedDateTime.ToUniversalTime
            ' Passed through as it is, with no conversion to NULL or UTC, unlike the other dates.
            .Item("@EstimatedStartDateUtc").Value = logItem.EstimatedStartDateTimeUtc
            .Item("@PlayingLocation").Value = logItem.PlayingLocation
            .Item("@PlayingState").Value = logItem.PlayingState
            ' A default PlayedDateTime is stored as NULL. Any other value is treated as local time
            ' and converted to UTC.
            .Item("@PlayedDateUtc").Value = If(logItem.PlayedDateTime <> Nothing, logItem.PlayedDateTime.ToUniversalTime, DBNull.Value)
            ' A zero length is stored as NULL. Otherwise it is stored in seconds, so 3 min 30 s
            ' becomes 210.
            .Item("@PlayedLength").Value = If(logItem.PlayedLength <> TimeSpan.Zero, logItem.PlayedLength.TotalSeconds, DBNull.Value)
            ' Zero counts as no location and is stored as NULL.
            .Item("@PlayedLocation").Value = If(logItem.PlayedLocation = 0, DBNull.Value, CObj(logItem.PlayedLocation))
            ' must store reference date/time with same day/time on-air for advanced display (local or scheduled log)
            .Item("@ReferenceDateUtc").Value = If(logItem.ReferenceDateTimeUtc = Nothing, DBNull.Value, CObj(logItem.ReferenceDateTimeUtc))
            If Not logItem.IsDisplayItemOnly Then
                ' Lengths go in as seconds after ModGeneral.Max against 0. The 0 from
                ' AddParamsToLogCommand is otherwise overwritten here.
                .Item("@ReferenceLength").Value = ModGeneral.Max(logItem.ReferenceLength.TotalSeconds, 0)
            End If
            .Item("@ActualLength").Value = ModGeneral.Max(logItem.ActualLength.TotalSeconds, 0)
            ' SpecificLength is nullable, so only Nothing becomes NULL and a zero length is stored
            ' as 0. ExtroOffset below instead maps zero to NULL.
            .Item("@SpecificLength").Value = If(logItem.SpecificLength Is Nothing, DBNull.Value, CObj(logItem.SpecificLength.Value.TotalSeconds))
            ' Empty or whitespace-only text is stored as NULL, so an empty string never reaches
            ' these columns.
            .Item("@ItemReference").Value = If(String.IsNullOrWhiteSpace(logItem.ItemReference), DBNull.Value, CObj(logItem.ItemReference))
            .Item("@ExtSchedulerReference").Value = If(String.IsNullOrWhiteSpace(logItem.ExtSchedulerReference), DBNull.Value, CObj(logItem.ExtSchedulerReference))
            ' A MediaId of 0 means no media and becomes NULL, and ItemNumber and ItemTitleId
            ' follow the same rule.
            .Item("@MediaId").Value = If(logItem.MediaId = 0, DBNull.Value, CObj(logItem.MediaId))
            If Not logItem.IsDisplayItemOnly Then
                .Item("@MediaExternalReference").Value = If(String.IsNullOrWhiteSpace(logItem.MediaExternalReference), DBNull.Value, CObj(logItem.MediaExternalReference))
                .Item("@ItemNumber").Value = If(logItem.ItemNumber = 0, DBNull.Value, CObj(logItem.ItemNumber))
            End If
            .Item("@ItemTitle").Value = If(String.IsNullOrWhiteSpace(logItem.ItemTitle), DBNull.Value, CObj(logItem.ItemTitle))
            If Not logItem.IsDisplayItemOnly Then
                .Item("@ItemTitleId").Value = If(logItem.ItemTitleId = 0, DBNull.Value, CObj(logItem.ItemTitleId))
            End If
            ' The numbered parameters 1..3 map to list positions 0..2, and any artist after the
            ' third is not stored. With two artists, ArtistName3 (and ArtistId3 when present) is
            ' set to NULL. Artists must not be Nothing, since Count is read.
            For ixArtist = 1 To 3
                If ixArtist <= logItem.Artists.Count Then
                    .Item("@ArtistName" & ToInvariantString(ixArtist)).Value = logItem.Artists(ixArtist - 1).ArtistName
                    If Not logItem.IsDisplayItemOnly Then
                        .Item("@ArtistId" & ToInvariantString(ixArtist)).Value = logItem.Artists(ixArtist - 1).ArtistId
                    End If
                Else
                    .Item("@ArtistName" & ToInvariantString(ixArtist)).Value = DBNull.Value
                    If Not logItem.IsDisplayItemOnly Then
                        .Item("@ArtistId" & ToInvariantString(ixArtist)).Value = DBNull.Value
                    End If
                End If
            Next
            .Item("@ChainType").Value = logItem.ChainType
            ' The item's Information and InformationString accessors are indexed by the same
            ' 1-based number as the parameter names. For display-only items the loop stops after
            ' 2, matching the parameters that exist.
            For ixInfo = 1 To 6
                If logItem.IsDisplayItemOnly And ixInfo > 2 Then Exit For
                .Item("@Information" & ToInvariantString(ixInfo)).Value = If(logItem.Information(ixInfo) = Nothing, DBNull.Value, CObj(logItem.Information(ixInfo)))
                .Item("@InformationString" & ToInvariantString(ixInfo)).Value = If(String.IsNullOrWhiteSpace(logItem.InformationString(ixInfo)), DBNull.Value, CObj(logItem.InformationString(ixInfo)))
            Next
            ' StartOffset is nullable, so only Nothing becomes NULL. ExtroOffset has no such
            ' state, so its zero is what becomes NULL.
            .Item("@StartOffset").Value = If(logItem.StartOffset Is Nothing, DBNull.Value, CObj(logItem.StartOffset.Value.TotalSeconds))
            .Item("@ExtroOffset").Value = If(logItem.ExtroOffset = TimeSpan.Zero, DBNull.Value, CObj(logItem.ExtroOffset.TotalSeconds))
            ' Volume points are written as the item's string form only when at least one point
            ' exists. Both Nothing and an empty list become NULL.
            .Item("@VolumePoints").Value = If(logItem.VolumePoints Is Nothing OrElse logItem.VolumePoints.Count = 0, DBNull.Value, CObj(logItem.GetVolumePointsAsString))
            .Item("@Settings").Value = If(String.IsNullOrWhiteSpace(logItem.Settings), DBNull.Value, CObj(logItem.Settings))
            ' The scheduler settings are stored as Json.NET text only when HasSettings reports
            ' something to keep.
            If logItem.SchedulerSettings IsNot Nothing AndAlso logItem.SchedulerSettings.HasSettings Then
                .Item("@SchedulerSettings").Value = JsonConvert.SerializeObject(logItem.SchedulerSettings)
            Else
                .Item("@SchedulerSettings").Value = DBNull.Value
            End If
            If Not logItem.IsDisplayItemOnly Then
                ' End triggers are serialised to JSON only when there is at least one. Otherwise
                ' the column is NULL.
                If logItem.EndTriggers IsNot Nothing AndAlso logItem.EndTriggers.Count > 0 Then
                    .Item("@EndTriggers").Value = JsonConvert.SerializeObject(logItem.EndTriggers)
                Else
                    .Item("@EndTriggers").Value = DBNull.Value
                End If
            End If
            ' When AutoTrimMode is off, all three auto-trim columns are NULL. When it is on, the
            ' trim goes in seconds and the play rate is written only if HasAutoTrimPlayRate is
            ' set.
            If logItem.AutoTrimMode Then
                .Item("@AutoTrimMode").Value = logItem.AutoTrimMode
                .Item("@AutoTrim").Value = logItem.AutoTrim.TotalSeconds
                .Item("@AutoTrimPlayRate").Value = If(logItem.HasAutoTrimPlayRate, CObj(logItem.AutoTrimPlayRate), DBNull.Value)
            Else
                .Item("@AutoTrimMode").Value = DBNull.Value
                .Item("@AutoTrim").Value = DBNull.Value
                .Item("@AutoTrimPlayRate").Value = DBNull.Value
            End If
            If Not logItem.IsDisplayItemOnly Then
                ' An id of 0 or below is stored as NULL. LastMajorEditAction is nullable, so only
                ' Nothing becomes NULL.
                .Item("@LastEditLocationId").Value = If(logItem.LastEditLocationId > 0, CObj(logItem.LastEditLocationId), DBNull.Value)
                .Item("@LastMajorEditAction").Value = If(logItem.LastMajorEditAction Is Nothing, DBNull.Value, CObj(logItem.LastMajorEditAction.GetValueOrDefault))
            End If
            ' FailureCode is written as it is, so a default value is stored rather than NULL.
            .Item("@FailureCode").Value = logItem.FailureCode
        End With

        Return True

    End Function

#End Region 'Commands

#Region "Properties"

    ''' <summary>
    ''' Anyone can read this property, but only code in the same assembly can set it.
    ''' PropertyChanged is raised only when the value actually changes, so setting the same value
    ''' twice raises no event.
    ''' </summary>
    Public Property AutoScheduleActive As Boolean
        Get
            Return _AutoScheduleActive
        End Get
        Friend Set(value As Boolean)
            If Not _AutoScheduleActive.Equals(value) Then
                _AutoScheduleActive = value
                NotifyPropertyChanged("AutoScheduleActive")
            End If
        End Set
    End Property

#End Region 'Properties

#Region "Methods"

    Public Class PopulateLogAnalysisParams
        ''' <summary>
        ''' If nothing else is set, the characteristic type is Promotion.
        ''' </summary>
        Public CharacteristicType As AttributeTypeInfo.AttributesTypeEnum = AttributeTypeInfo.AttributesTypeEnum.Promotion

    End Class

    Partial Public Class ReadAttributesCountResult
        Public Property AttributeNumber As Integer
    End Class

    ''' <summary>
    ''' The entry at itemSequence is replaced by all of items. The first item takes over that exact
    ''' sequence and is written with WriteItem. The others get new indexes in the same base, spaced
    ''' by a fixed step, and are written with WriteNewItem. Each write uses cn/tn and stops at the
    ''' first failure. Writes already made stay issued on cn/tn, so undoing them is left to whoever
    ''' owns the transaction.
    ''' </summary>
    Private Function PrvReplaceItemWithItems(itemSequence As LogItemSequence, items As LogItems, cn As SqlClient.SqlConnection, tn As SqlClient.SqlTransaction,
                                            inhibitWriteHistory As Boolean, silentMode As Boolean) As Boolean

        ' With the tracing level fixed at Ignore, EnterMethod and each ExitMethod below form a
        ' pair around the method.
        Const dbgLvl As DebugMode = DebugMode.Ignore 'ignore
        Dim dbgMsg As String = String.Format("itemSeq {0}", itemSequence.ToString)
        EnterMethod(dbgLvl, dbgMsg)

        Dim result As Boolean
        ' A zero reference or base marks an unsaved or unknown entry, which cannot be replaced.
        If itemSequence.Reference = 0 Or itemSequence.SequenceBase = 0 Then
            dbgMsg = "no reference/sequenceBase supplied"
            ExitMethod(dbgMsg)
            Return False
        End If
        If cn Is Nothing Then
            dbgMsg = "no connection supplied"
            ExitMethod(dbgMsg)
            Return False
        End If
        If cn Is Nothing Then
            dbgMsg = "no connection supplied"
            ExitMethod(dbgMsg)
            Return False
        End If
        If items Is Nothing OrElse items Is Nothing Then
            dbgMsg = "no items supplied to replace with"
            ExitMethod(dbgMsg)
            Return False
        End If
        ' The next entry's position sets the upper limit for the new indexes.
        Dim seqAfterSource As LogItemSequence = ReadNextItemSequence(itemSequence)
        ' When there is no following entry, a base or index of 0 comes back, and the gap is
        ' measured against GetSequencesLastIndex instead, as it is when the following entry lies
        ' in a later hour.
        If seqAfterSource.SequenceBase <> itemSequence.SequenceBase Or seqAfterSource.SequenceIndex = 0 Then seqAfterSource = GetSequencesLastIndex(itemSequence)

        ' determine a spacing for the new items, at least 1 so each keeps its own index; with no
        ' room for them all before the following entry nothing is written
        Dim spacing = Math.Max(CInt((seqAfterSource.SequenceIndex - itemSequence.SequenceIndex) / (items.Count + 3)), 1)
        ' Example: the source index is 100, the next entry is at 101, and there are 3 items. The
        ' spacing is Max(CInt(1/6), 1) = 1, and (3-1)*1 = 2 >= 1, so nothing is written. A single
        ' item skips this test, because it only reuses the source slot.
        If items.Count > 1 AndAlso (items.Count - 1) * spacing >= seqAfterSource.SequenceIndex - itemSequence.SequenceIndex Then
            dbgMsg = "no room for the items before the following entry"
            ExitMethod(dbgMsg)
            Return False
        End If

        ' The index starts at the source index, which the first item reuses. Example: from 100
        ' with the next entry at 200 and 3 items, 100/6 = 16.67 rounds to a spacing of 17, giving
        ' indexes 100, 117 and 134.
        Dim index = itemSequence.SequenceIndex
        With items
            For ixItem = 1 To .Count
                Dim item = items(ixItem - 1)
                If ixItem = 1 Then
                    item.ItemSequence = itemSequence
                Else
                    item.ItemSequence = New LogItemSequence(itemSequence.SequenceBase, index)
                End If
                ' Notifications and hour timing updates are turned off for each write in this
                ' batch. The history flag and silent mode come from the caller.
                Dim newParams As New WriteItemParams(items(ixItem - 1), True, silentMode)
                newParams.RaiseNotifications = False
                newParams.UpdateHourTimings = False
                newParams.InhibitWriteHistory = inhibitWriteHistory
                newParams.SilentMode = silentMode
                If ixItem = 1 Then
                    ' The first item overwrites the existing entry at the source sequence. The
                    ' others are inserted as new rows.
                    result = WriteItem(cn, tn, newParams)
                Else
                    result = WriteNewItem(cn, tn, newParams)
                End If
                If Not result Then
                    Return False
                End If
                ' The index moves on after every item, including the first, so the second item
                ' lands one spacing after the source.
                index += spacing
            Next
        End With

        dbgMsg = "Success"
        ExitMethod(dbgMsg)
        Return True

    End Function

    ''' <summary>
    ''' History entries are silently dropped when no database is attached. Notes are passed on as
    ''' given, even Nothing, unlike the dated overloads, which turn Nothing into an empty string.
    ''' </summary>
    Public Sub LogActionToHistory(eventId As SecurityLogging.ScheduledLogEventIdsEnum, firstReference As String,
                                  secondReference As String, notes As String, Optional status As DirectoryEventStatusEnum = DirectoryEventStatusEnum.None) Implements ILog.LogActionToHistory

        If _MyriadDatabase IsNot Nothing Then
            Dim eventNotes = notes
            Dim stationText As String = Nothing
            If Me.StationInfo IsNot Nothing Then
                stationText = Me.StationInfo.ToString
            Else
                stationText = String.Format("ID: {0}", _StationId)
            End If
            ' Every entry is filed under the ScheduledLog area. The station is named by
            ' StationInfo when it is known, and otherwise by its numeric id.
            _MyriadDatabase.LogActionToHistory(SecurityLogging.AppAreaIdsEnum.ScheduledLog, eventId, StationId, stationText, firstReference, secondReference, eventNotes, status)
        End If

    End Sub

    ''' <summary>
    ''' This is the same as the fuller overload with isSystemEvent set to False.
    ''' </summary>
    Public Sub LogActionWithDatesToHistory(eventId As SecurityLogging.ScheduledLogEventIdsEnum, dateTime1Utc As DateTime, dateTime2Utc As DateTime,
                                           notes As String, status As DirectoryEventStatusEnum) Implements ILog.LogActionWithDatesToHistory

        LogActionWithDatesToHistory(eventId, dateTime1Utc, dateTime2Utc, notes, False, status)

    End Sub

    ''' <summary>
    ''' An EventItem is built with the two dates and stamped with the current UTC time as its event
    ''' date. It is also tied to this station's directory event database station and then handed to
    ''' the database history.
    ''' </summary>
    Public Sub LogActionWithDatesToHistory(eventId As SecurityLogging.ScheduledLogEventIdsEnum, dateTime1Utc As DateTime, dateTime2Utc As DateTime,
                                           notes As String, isSystemEvent As Boolean, status As DirectoryEventStatusEnum) Implements ILog.LogActionWithDatesToHistory

        If _MyriadDatabase IsNot Nothing Then
            Dim eventNotes = If(notes, "")
            Dim stationText As String = Nothing
            If Me.StationInfo IsNot Nothing Then
                stationText = Me.StationInfo.ToString
            Else
                stationText = String.Format("ID:{0}", _StationId)
            End If
            Dim ei As New EventItem(SecurityLogging.AppAreaIdsEnum.ScheduledLog, eventId, stationText, dateTime1Utc, dateTime2Utc, eventNotes, status)
            ei.EventDateUtc = DateTime.UtcNow
            ei.IsSystemEvent = isSystemEvent
            ei.DatabaseStation = _MyriadDatabase.GetDirectoryEventDatabaseStation(StationId)
            _MyriadDatabase.LogActionToHistory(ei, StationId)
        End If

    End Sub

    ''' <summary>
    ''' The two references are trimmed and joined before the notes into one notes text, with blanks
    ''' left out. For example, " A1 ", Nothing and "moved" give "A1 moved". A Nothing value for
    ''' notes compares as empty and adds nothing. The dates and flags pass straight through to the
    ''' overload above.
    ''' </summary>
    Public Sub LogActionWithDatesToHistory(eventId As SecurityLogging.ScheduledLogEventIdsEnum, dateTime1Utc As DateTime, dateTime2Utc As DateTime,
                                           firstReference As String, secondReference As String, notes As String, isSystemEvent As Boolean, status As DirectoryEventStatusEnum) Implements ILog.LogActionWithDatesToHistory

        If firstReference Is Nothing Then firstReference = "" Else firstReference = firstReference.Trim
        If secondReference Is Nothing Then secondReference = "" Else secondReference = secondReference.Trim
        Dim notesSb As New StringBuilder
        If firstReference > "" Then notesSb.Append(firstReference & " ")
        If secondReference > "" Then notesSb.Append(secondReference & " ")
        If notes > "" Then notesSb.Append(notes)
        LogActionWithDatesToHistory(eventId, dateTime1Utc, dateTime2Utc, notesSb.ToString.Trim, isSystemEvent, status)

    End Sub

#End Region 'Methods

End Class
