' Reads schedule data for one station from SQL Server. The first function lists each clock, clock
' assignment set or station rule set, with its reference, guid, status, default flag and UTC
' last-modified time, and can limit the list to rows changed since a given time. The second
' function loads one ordered rule set, marks it as overriding the station defaults when any row
' was found, and can fill in missing rules based on the station's SchedulePlus feature. Each call
' opens its own connection, and any failure comes back inside the ObjectResult as a reported
' message plus the exception rather than being thrown.
Imports System.Data.Common
Imports System.Data.SqlClient
Imports GaldeLio.Common6
Imports GaldeLio.Common6.DatabaseMethods
Imports GaldeLio.Common6.Formatting
Imports GaldeLio.MyriadDatabaseCore6.Music
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Rules
Imports GaldeLio.MyriadDatabaseCore6.Stations
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.Schedule.ScheduleItems
Imports Prism.Commands

Namespace Schedule
Partial Public Class Storage
    Implements System.ComponentModel.INotifyPropertyChanged

#Region "ClockAssignmentSets"
    ''' <summary>
    ''' Builds one query whose columns are the same for all three element types, so a single loop
    ''' can turn the rows into ScheduleItemsModifiedSinceResult objects.
    ''' </summary>
    Public Async Function ReadItemsModifiedSinceAsync(ByVal stationId As Integer, ByVal itemType As IScheduleElement.ScheduleElementType, ByVal modifiedSinceUtc As Date?) _
        As Task(Of ObjectResult(Of List(Of ScheduleItemsModifiedSinceResult)))
        Try
            Using connectionToUse = Await _MyriadDatabase.GetNewDbConnectionAsync(False)
                Dim sql As String = ""
                Select Case itemType
                    Case IScheduleElement.ScheduleElementType.Clock
                        ' The Clocks query returns a constant 0 as IsDefault, so clocks always
                        ' come back with IsDefault False and the columns match the other two
                        ' queries.
                        sql = "SELECT ClockReference as Reference,LastModifiedDateUtc,Guid,ItemStatus,IsDefault=0 FROM Clocks"
                    Case IScheduleElement.ScheduleElementType.ClockAssignmentSet
                        sql = "SELECT SetReference as Reference,LastModifiedDateUtc,Guid,ItemStatus,IsDefault FROM ClockAssignmentSets"
                    Case IScheduleElement.ScheduleElementType.StationRules
                        sql = "SELECT RulesReference as Reference,LastModifiedDateUtc,Guid,ItemStatus,IsDefault FROM StationRules"
                End Select
                sql &= " WHERE StationId=@StationId"
                ' The comparison is inclusive, so an item stamped exactly at modifiedSinceUtc is
                ' returned again; passing Nothing returns every row for the station.
                If modifiedSinceUtc.HasValue Then
                    sql &= " AND LastModifiedDateUtc>=@LastModifiedUtc"
                End If
                Using command As New SqlCommand(sql, connectionToUse)
                    command.Parameters.AddWithValue("@StationId", stationId)
                    If modifiedSinceUtc.HasValue Then
                        command.Parameters.AddWithValue("@LastModifiedUtc", modifiedSinceUtc.Value)
                    End If
                    Dim items As New List(Of ScheduleItemsModifiedSinceResult)
                    ' The query goes through the retrying reader helper with the arguments 5 and
                    ' 250, the same ones ReadRuleSetAsync uses.
                    Using reader = Await ExecuteReaderRetryAsync(command, 5, 250)
                        While Await reader.ReadAsync()
                            ' SafeItem supplies the given default when a column has no value, so a
                            ' row with no timestamp gives Date.MinValue marked as UTC.
                            items.Add(New ScheduleItemsModifiedSinceResult With {
                                      .ElementReference = SafeItem(Of Integer)(reader, "Reference", 0),
                                      .Guid = SafeItem(Of Guid)(reader, "guid", Guid.Empty),
                                      .ItemStatus = SafeItem(Of ItemStatusFlags)(reader, "ItemStatus", 0),
                                      .IsDefault = SafeItem(Of Boolean)(reader, "IsDefault", False),
                                      .LastModifiedUtc = Date.SpecifyKind(SafeItem(Of Date)(reader, "LastModifiedDateUtc", Date.MinValue), DateTimeKind.Utc)
                                  })
                        End While
                    End Using
                    Return New ObjectResult(Of List(Of ScheduleItemsModifiedSinceResult))(items)
                End Using
            End Using
        Catch ex As Exception
            ' This catch also covers connection failures, not only failures of the query itself.
            Dim message = ___BRDebug.ReportError($"reading the last modified information for {itemType}'s for Station {stationId} from the database", ex, True, False)
            Return New ObjectResult(Of List(Of ScheduleItemsModifiedSinceResult))(message, ex)
        End Try
    End Function

#End Region

#Region "Rules"

#Region "Read Items"

    Public Async Function ReadRuleSetAsync(ByVal stationId As Integer, ByVal itemType As MediaItemTypes,
                                 ByVal setType As RuleSet.SetTypeEnum, ByVal setReference As Integer, ByVal attributeNumber As Integer, ByVal ensureHasAllRules As Boolean) _
        As Task(Of ObjectResult(Of RuleSet))
        '************************************************************************************************
        'Purpose:   Returns all Rules for the given type and reference from the database
        '
        'Inputs:    stationId - the station ID 
        '           setType - the type of rule set to retrieve
        '           reference - the reference number used by clock's and clock assignment sets
        '           MediaType - the media type for rules that need it
        '           attributeNumber - the attribute number for rules for music
        '           EnsureHasAllRules - if true, go through the list of rules and see if any are missing
        '            if so add them. This is used to make sure the most recently added Rules are present.
        '
        'Returns:   an ObjectResult(Of RuleSet) containing the Rules
        '
        If _MyriadDatabase Is Nothing Then Return New ObjectResult(Of RuleSet)(My.Resources.DatabaseResources.NoDatabaseObjectText, Nothing)
        ' Zero passes this check, and stays zero below, so legacy default rows stored with
        ' StationId 0 can still be read.
        If stationId < 0 Then Return New ObjectResult(Of RuleSet)(My.Resources.DatabaseResources.NotValidStationIdText, Nothing)

        'LegacyCategoryDefault and LegacyStationDefault rules had a stationid of 0, 
        'they now have the StationAttributesId so we dont want 0!
        If stationId > 0 AndAlso (setType = RuleSet.SetTypeEnum.LegacyCategoryDefault Or setType = RuleSet.SetTypeEnum.LegacyStationDefault) Then
            ' For a positive station, the two legacy default set types are looked up by the
            ' station attributes id. That remapped id is also the one passed to the feature check
            ' further down.
            stationId = _MyriadDatabase.GetStationAttributesId(stationId)
        End If
        Try
            Using connectionToUse = Await _MyriadDatabase.GetNewDbConnectionAsync(False)
                ' The set's identity fields are filled in before any row is read, so a set that
                ' turns out to be empty still carries them.
                Dim items As New RuleSet(itemType, setType, setReference, attributeNumber)
                Using command As New SqlCommand("SELECT * FROM ScheduleRules " &
                                                 "WHERE StationId=@stationId AND ItemType=@ItemType " &
                                                 "AND setType=@setType AND setReference=@setReference " &
                                                    "AND AttributeNumber=@AttributeNumber ORDER BY RuleIndex", connectionToUse)
                    command.Parameters.AddWithValue("@stationId", stationId)
                    command.Parameters.AddWithValue("@ItemType", CInt(itemType))
                    command.Parameters.AddWithValue("@setType", CInt(setType))
                    command.Parameters.AddWithValue("@setReference", setReference)
                    command.Parameters.AddWithValue("@attributeNumber", attributeNumber)
                    Try
                        Using reader = Await ExecuteReaderRetryAsync(command, 5, 250)
                            While Await reader.ReadAsync
                                Dim newItem = ReadRuleFromReader(reader)
                                If newItem IsNot Nothing Then
                                    ' Any readable row, including the no-rules marker, makes this
                                    ' set replace the station defaults.
                                    items.OverrideDefaultRules = True 'if we have read ANYTHING then Override defaults for the station
                                    ' The marker clears only the rules read before it, and rows
                                    ' are in RuleIndex order. For rows A, marker, B the result is
                                    ' just B; for a marker alone it is an empty set that still
                                    ' overrides the defaults.
                                    If TypeOf newItem Is NoRulesRule Then
                                        'no rules! This is the "Empty" rules item (RuleTypes = 9999 i.e. none of the Rules...).. dont add it
                                        items.Rules.Clear()
                                    Else
                                        items.Rules.Add(newItem)
                                    End If
                                End If
                            End While
                        End Using
                    Catch ex As Exception
                        ' Query and read failures are reported here with their own wording,
                        ' separate from the connection failure reported in the outer catch.
                        Return New ObjectResult(Of RuleSet)(___BRDebug.ReportError($"reading {EnumFunctions.EnumDescription(setType)} Rules {setReference} for station {stationId}", ex, True, False), ex)
                    End Try
                End Using

                ' When no row was read at all, the result holds no RuleSet, which tells the caller
                ' that no stored set exists. The feature lookup is only made when a set will
                ' actually be returned.
                If items.Rules.Count > 0 Or items.OverrideDefaultRules Then
                    Dim isPremium = Await _MyriadDatabase.IsStationFeatureEnabledAsync(stationId, EnablerCodeFeaturesFlags.SchedulePlus)
                    ' EnsureHasAllRules depends on whether SchedulePlus is enabled, so the rules
                    ' it adds can differ between premium and standard stations.
                    If ensureHasAllRules Then items.EnsureHasAllRules(isPremium)
                    Return New ObjectResult(Of RuleSet)(items)
                End If
                Return New ObjectResult(Of RuleSet)()
            End Using
        Catch ex As Exception
            Return New ObjectResult(Of RuleSet)(___BRDebug.ReportError($"getting a connection to the database to read {EnumFunctions.EnumDescription(setType)} Rules {setReference} for station {stationId}", ex, True, False), ex)
        End Try
    End Function

#End Region

#End Region

End Class
End Namespace
