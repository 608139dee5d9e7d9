Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Windows.Media
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.Media
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Rules
Imports GaldeLio.MyriadMediaEngineCore6
Imports Newtonsoft.Json

Namespace Schedule

    ''' <summary>
    ''' The clock line types whose title UpdateClockLineTitle looks up: Clock and Rules lines
    ''' carry the MyriadItemTypes values of a clock and a station rules set; the scheduler lines
    ''' keep their own title.
    ''' </summary>
    Public Enum MiniatureItemTypes
        Rules = MyriadItemTypes.StationRules
        Clock = MyriadItemTypes.Clock
        Scheduler = -1
        BreakScheduler = -2
    End Enum

    Partial Public Class Storage
        Implements INotifyPropertyChanged

#Region "Clocks"

        ''' <summary>
        ''' Writes a clock, its category rules and its lines.
        ''' </summary>
        Public Function WriteClock(clock As Clock, Optional flags As WriteFlags = WriteFlags.None) As BooleanResult
            Return WriteClockInternal(clock, flags)
        End Function

        ''' <summary>
        ''' Fills a clock's information from a row of the Clocks table.
        ''' </summary>
        Private Sub FillClockInfoFromReader(info As ClockInfo, reader As SqlDataReader)
            With info
                .ClockReference = DatabaseMethods.SafeItem(reader, "ClockReference", 0)
                .StationId = DatabaseMethods.SafeItem(reader, "StationId", 0)
                .ClockName = DatabaseMethods.SafeItem(reader, "ClockName", "")
                .HourMode = DatabaseMethods.SafeItem(reader, "Mode", ClockInfo.AvailableHourModes.AutoFade)
                .ClockType = DatabaseMethods.SafeItem(reader, "Type", ClockInfo.ClockTypeEnum.SimpleClock)
                .StationRulesReference = DatabaseMethods.SafeItem(reader, "StationRulesReference", 0)
                .Guid = DatabaseMethods.SafeItem(reader, "Guid", Guid.Empty)
                .LastModifiedDateTimeUtc = DateTime.SpecifyKind(DatabaseMethods.SafeItem(reader, "LastModifiedDateUtc", Date.MinValue), DateTimeKind.Utc)
                .ItemStatus = CType(DatabaseMethods.SafeItem(reader, "ItemStatus", 0), ItemStatusFlags)
                .ShowTitle = DatabaseMethods.SafeItem(reader, "ShowTitle", DirectCast(Nothing, String))
                ' Presenters are stored as one comma-separated string of ids.
                .ShowPresenters = DatabaseMethods.SafeItem(reader, "ShowPresenters", "").
                    Split({","c}, StringSplitOptions.RemoveEmptyEntries).
                    Select(Function(p) CInt(p)).ToList
            End With
        End Sub

        ''' <summary>
        ''' Builds a clock from a row of the Clocks table: its information, colour and settings.
        ''' Rules and lines are read by the caller. Returns Nothing when the row can't be read.
        ''' </summary>
        Private Function FillClockFromReader(reader As SqlDataReader, attributesStationId As Integer) As Clock
            Try
                Dim newClock As New Clock
                FillClockInfoFromReader(newClock, reader)
                Dim backColor = DatabaseMethods.SafeItem(reader, "BackColor", "")
                If backColor > "" Then
                    newClock.BackColor = CType(ColorConverter.ConvertFromString(backColor), Color)
                End If
                Dim settings = DatabaseMethods.SafeItem(reader, "Settings", "")
                If settings > "" Then
                    newClock.Settings = JsonConvert.DeserializeObject(Of ClockSettings)(settings)
                End If
                ' Credentials are stored encrypted (WriteClockInternal); the clock holds them plain.
                If newClock.Settings?.SimulcastLogFilesLocation IsNot Nothing AndAlso newClock.Settings.SimulcastLogFilesLocation.CredentialsEncrypted Then
                    newClock.Settings.SimulcastLogFilesLocation.DecryptCredentials()
                End If
                Return newClock
            Catch ex As Exception
                ReportError(String.Format(My.Resources.DatabaseResources.ReadingClock0Text, DatabaseMethods.SafeItem(reader, "ClockReference", 0)), ex, True, False)
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' The hour on the base week (Storage.ConvertHourDateTimeToDefaultBaseHourDateTime) of a
        ''' day index (0 = Monday) and hour.
        ''' </summary>
        Public Shared Function GetHourDateTimeFromDayAndHour(dayIndex As Integer, hour As Integer) As Date
            Return New Date(1900, 1, 1).AddDays(dayIndex).AddHours(hour)
        End Function

#End Region

#Region "Station Rules"

        ''' <summary>
        ''' A new, unsaved station rules set for the station, with a rule set and criteria for each of
        ''' its song and link categories. Test rules carry no name.
        ''' </summary>
        Public Function GetNewStationRules(stationId As Integer, schedulePlusMode As Boolean, isTestStationRules As Boolean) As StationRules
            Dim newRules As New StationRules With {.StationId = stationId}
            If Not isTestStationRules Then
                newRules.RulesName = String.Format(My.Resources.RuleResources.ValueNoSpaceStationRulesText, "")
            End If
            EnsureStationRulesHasAllAttributes(newRules, schedulePlusMode, True)
            Return newRules
        End Function

        ''' <summary>
        ''' Adds a rule set and criteria for each song and link category of the station that the rules
        ''' lack. New rule sets get the default rules when setToDefaults is set, else they start empty.
        ''' </summary>
        Private Sub EnsureStationRulesHasAllAttributes(stationRules As StationRules, schedulePlusMode As Boolean, setToDefaults As Boolean)
            If _MyriadDatabase Is Nothing OrElse stationRules Is Nothing Then Exit Sub
            Dim attributesStationId = _MyriadDatabase.GetStationAttributesId(stationRules.StationId)
            For Each itemType In {MediaItemTypes.Song, MediaItemTypes.Link}
                Dim ruleSets = If(itemType = MediaItemTypes.Song, stationRules.SongCategoriesRuleSet, stationRules.LinkCategoriesRuleSet)
                Dim criteria = If(itemType = MediaItemTypes.Song, stationRules.Settings.SongCategoryCriteria, stationRules.Settings.LinkCategoryCriteria)
                Dim categories = _MyriadDatabase.GetStationAttributes(attributesStationId, itemType, AttributeTypeInfo.AttributesTypeEnum.Category, False)
                If categories Is Nothing Then Continue For
                For Each category In categories
                    If Not ruleSets.ContainsKey(category.AttributeNumber) Then
                        Dim newSet As New RuleSet(itemType, RuleSet.SetTypeEnum.StationRules, stationRules.RulesReference, category.AttributeNumber)
                        If setToDefaults Then newSet.SetToDefaults(itemType, schedulePlusMode)
                        ruleSets.Add(category.AttributeNumber, newSet)
                    End If
                    If criteria IsNot Nothing AndAlso Not criteria.ContainsKey(category.AttributeNumber) Then
                        criteria.Add(category.AttributeNumber, New PerAttributeCriteria)
                    End If
                Next
            Next
        End Sub

        ''' <summary>
        ''' Fills station rules information (or whole station rules, with their settings) from a
        ''' row of the StationRules table. Returns False when the row can't be read.
        ''' </summary>
        Private Function FillStationRulesFromReader(info As StationRulesInformation, reader As SqlDataReader) As Boolean
            Try
                With info
                    .RulesReference = DatabaseMethods.SafeItem(reader, "RulesReference", 0)
                    .StationId = DatabaseMethods.SafeItem(reader, "StationId", 0)
                    .RulesName = DatabaseMethods.SafeItem(reader, "RulesName", "")
                    .IsDefault = DatabaseMethods.SafeItem(reader, "IsDefault", False)
                    For i = 0 To reader.FieldCount - 1
                        Select Case reader.GetName(i).ToLowerInvariant
                            Case "guid"
                                .Guid = DatabaseMethods.SafeItem(reader, "Guid", Guid.Empty)
                            Case "itemstatus"
                                .ItemStatus = CType(DatabaseMethods.SafeItem(reader, "ItemStatus", 0), ItemStatusFlags)
                            Case "lastmodifieddateutc"
                                .LastModifiedDateTimeUtc = DateTime.SpecifyKind(DatabaseMethods.SafeItem(reader, "LastModifiedDateUtc", Date.MinValue), DateTimeKind.Utc)
                            Case "settings"
                                Dim settings = DatabaseMethods.SafeItem(reader, "Settings", "")
                                If TypeOf info Is StationRules AndAlso settings > "" Then
                                    DirectCast(info, StationRules).Settings = JsonConvert.DeserializeObject(Of StationRulesSettings)(settings)
                                End If
                        End Select
                    Next
                End With
                Return info.RulesReference > 0
            Catch ex As Exception
                ReportError(String.Format(My.Resources.RuleResources.ReadingStationRules0Text, info?.RulesReference), ex, True, False)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Writes station rules and their song and link category rule sets. A new set (reference 0)
        ''' is inserted and takes the new reference.
        ''' </summary>
        Public Function WriteStationRules(stationRules As StationRules, Optional flags As WriteFlags = WriteFlags.None) As BooleanResult
            If _MyriadDatabase Is Nothing Then Return New BooleanResult(False) With {.FailMessage = My.Resources.DatabaseResources.NoDatabaseObjectText}
            If stationRules Is Nothing Then Return New BooleanResult(False)
            Try
                Using cn = _MyriadDatabase.GetNewDbConnection(False)
                    Const sql = "IF NOT EXISTS(SELECT TOP 1 1 FROM [StationRules] WHERE RulesReference=@RulesReference)
   BEGIN
      INSERT INTO [StationRules] (StationId, RulesName, IsDefault, Settings, Guid, LastModifiedDateUtc, ItemStatus)
             VALUES (@StationId, @RulesName, @IsDefault, @Settings, @Guid, @LastModifiedDateUtc, @ItemStatus)
      SELECT CAST(SCOPE_IDENTITY() AS int)
   END
ELSE
   BEGIN
      UPDATE [StationRules] SET StationId=@StationId, RulesName=@RulesName, IsDefault=@IsDefault, Settings=@Settings, Guid=@Guid,
             LastModifiedDateUtc=@LastModifiedDateUtc, ItemStatus=@ItemStatus
             WHERE RulesReference=@RulesReference
      SELECT @RulesReference
   END"
                    With stationRules
                        If (flags And WriteFlags.InhibitAutoUpdateLastModified) = 0 Then .LastModifiedDateTimeUtc = DateTime.UtcNow
                        If .Guid = Guid.Empty Then .Guid = Guid.NewGuid
                        Using cmd As New SqlCommand(sql, cn)
                            cmd.Parameters.Add("@RulesReference", SqlDbType.Int).Value = .RulesReference
                            cmd.Parameters.Add("@StationId", SqlDbType.Int).Value = .StationId
                            cmd.Parameters.Add("@RulesName", SqlDbType.NVarChar).Value = If(.RulesName, "")
                            cmd.Parameters.Add("@IsDefault", SqlDbType.Bit).Value = .IsDefault
                            cmd.Parameters.Add("@Settings", SqlDbType.NVarChar).Value = JsonConvert.SerializeObject(.Settings)
                            cmd.Parameters.Add("@Guid", SqlDbType.UniqueIdentifier).Value = .Guid
                            cmd.Parameters.Add("@LastModifiedDateUtc", SqlDbType.DateTime).Value = .LastModifiedDateTimeUtc
                            cmd.Parameters.Add("@ItemStatus", SqlDbType.Int).Value = CInt(.ItemStatus)
                            Dim newReference = CInt(DatabaseMethods.ExecuteScalarRetry(cmd, 5, 10))
                            If newReference = 0 Then Return New BooleanResult(False) With {.FailMessage = String.Format(My.Resources.RuleResources.ReadingStationRules0Text, stationRules.RulesName)}
                            If .RulesReference = 0 Then .RulesReference = newReference
                        End Using

                        For Each itemType In {MediaItemTypes.Song, MediaItemTypes.Link}
                            Using cmdRemove As New SqlCommand("DELETE FROM ScheduleRules WHERE StationId=@StationId AND SetType=@SetType AND SetReference=@SetReference AND ItemType=@ItemType", cn)
                                cmdRemove.Parameters.AddWithValue("@StationId", .StationId)
                                cmdRemove.Parameters.AddWithValue("@SetType", CInt(RuleSet.SetTypeEnum.StationRules))
                                cmdRemove.Parameters.AddWithValue("@SetReference", .RulesReference)
                                cmdRemove.Parameters.AddWithValue("@ItemType", CInt(itemType))
                                DatabaseMethods.ExecuteNonQueryRetry(cmdRemove, 5, 250)
                            End Using
                            Dim ruleSets = If(itemType = MediaItemTypes.Song, .SongCategoriesRuleSet, .LinkCategoriesRuleSet).Values.ToList
                            For Each rs In ruleSets
                                rs.SetType = RuleSet.SetTypeEnum.StationRules
                                rs.SetReference = .RulesReference
                            Next
                            Dim result = WriteRuleSetsToConnection(.StationId, ruleSets, cn)
                            If result Is Nothing OrElse Not result.Result Then Return result
                        Next
                    End With
                End Using
                Return New BooleanResult(True)
            Catch ex As Exception
                Dim errorText = ReportError(String.Format(My.Resources.RuleResources.ReadingStationRules0Text, stationRules.RulesName), ex, True, False)
                Return New BooleanResult(ex) With {.FailMessage = errorText}
            End Try
        End Function

        ''' <summary>
        ''' Adds the rules of each rule set as ScheduleRules rows, on an open connection; the caller
        ''' removes the old rows. A set that overrides the defaults with no rules is written as one
        ''' NoRulesRule row, as ReadClockScheduleRulesFromConnection reads it.
        ''' </summary>
        Private Function WriteRuleSetsToConnection(stationId As Integer, ruleSets As List(Of RuleSet), cn As SqlConnection) As BooleanResult
            If ruleSets Is Nothing Then Return New BooleanResult(True)
            Const sql = "INSERT INTO ScheduleRules (StationId, ItemType, SetType, SetReference, AttributeNumber, RuleIndex, RuleNumber, IsBreakable, Settings)
             VALUES (@StationId, @ItemType, @SetType, @SetReference, @AttributeNumber, @RuleIndex, @RuleNumber, @IsBreakable, @Settings)"
            For Each rs In ruleSets
                Dim rules As List(Of RuleBase) = rs.Rules.ToList
                If rules.Count = 0 Then
                    If Not rs.OverrideDefaultRules Then Continue For
                    rules.Add(New NoRulesRule)
                End If
                For ruleIndex = 0 To rules.Count - 1
                    Try
                        Using cmd As New SqlCommand(sql, cn)
                            cmd.Parameters.AddWithValue("@StationId", stationId)
                            cmd.Parameters.AddWithValue("@ItemType", CInt(rs.ItemType))
                            cmd.Parameters.AddWithValue("@SetType", CInt(rs.SetType))
                            cmd.Parameters.AddWithValue("@SetReference", rs.SetReference)
                            cmd.Parameters.AddWithValue("@AttributeNumber", rs.AttributeNumber)
                            cmd.Parameters.AddWithValue("@RuleIndex", ruleIndex)
                            cmd.Parameters.AddWithValue("@RuleNumber", CInt(rules(ruleIndex).RuleNumber))
                            cmd.Parameters.AddWithValue("@IsBreakable", rules(ruleIndex).IsBreakable)
                            cmd.Parameters.AddWithValue("@Settings", If(rules(ruleIndex).GetSettings(), ""))
                            DatabaseMethods.ExecuteNonQueryRetry(cmd, 5, 250)
                        End Using
                    Catch ex As Exception
                        Dim errorText = ReportError($"adding rule {ruleIndex} for attribute {rs.AttributeNumber}", ex)
                        Return New BooleanResult(ex) With {.FailMessage = errorText}
                    End Try
                Next
            Next
            Return New BooleanResult(True)
        End Function

        Public Function ReadStationRulesReference(guid As String, silentMode As Boolean) As Integer
            Return CInt(If(ReadStationRulesValue("RulesReference", "[Guid]=@Key", guid, silentMode), 0))
        End Function

        Public Function ReadStationRulesGuid(rulesReference As Integer, silentMode As Boolean) As Guid
            Return CType(If(ReadStationRulesValue("Guid", "RulesReference=@Key", rulesReference, silentMode), Guid.Empty), Guid)
        End Function

        Public Function ReadStationRulesName(rulesReference As Integer, silentMode As Boolean) As String
            Return CStr(ReadStationRulesValue("RulesName", "RulesReference=@Key", rulesReference, silentMode))
        End Function

        Public Function ReadStationRulesNameByGuid(guid As String, silentMode As Boolean) As String
            Return CStr(ReadStationRulesValue("RulesName", "[Guid]=@Key", guid, silentMode))
        End Function

        ''' <summary>
        ''' One column of the first StationRules row that matches; Nothing when none does or the read
        ''' fails.
        ''' </summary>
        Private Function ReadStationRulesValue(column As String, where As String, key As Object, silentMode As Boolean) As Object
            If _MyriadDatabase Is Nothing Then Return Nothing
            Try
                Using cn = _MyriadDatabase.GetNewDbConnection(False)
                    Using cmd As New SqlCommand($"SELECT TOP 1 [{column}] FROM StationRules WHERE {where}", cn)
                        cmd.Parameters.AddWithValue("@Key", key)
                        Dim value = cmd.ExecuteScalar
                        Return If(value Is DBNull.Value, Nothing, value)
                    End Using
                End Using
            Catch ex As Exception
                ReportError(String.Format(My.Resources.RuleResources.ReadingStationRules0Text, key), ex, silentMode, False)
                Return Nothing
            End Try
        End Function

#End Region

#Region "Decks"

        ''' <summary>
        ''' Fills a deck item's scheduling columns from a MediaDeck row.
        ''' </summary>
        Public Shared Sub FillMediaDeckItemFromReader(reader As SqlDataReader, item As MediaDeckItem)
            If item Is Nothing Then Exit Sub
            With item
                .CategoryIndex = DatabaseMethods.SafeItem(reader, "CategoryIndex", 0)
                .CategoryNumber = DatabaseMethods.SafeItem(reader, "CategoryNumber", .CategoryNumber)
                .Position = DatabaseMethods.SafeItem(reader, "Position", 0)
                .CurTimesTested = DatabaseMethods.SafeItem(reader, "CurTimesTested", 0)
                .AvgTimesTestedBeforeSchedule = DatabaseMethods.SafeItem(reader, "AvgTimesTestedBeforeSchedule", 0)
                .NumTimesInAverage = DatabaseMethods.SafeItem(reader, "NumTimesInAverage", 0)
                .CurTimesPlayed = DatabaseMethods.SafeItem(reader, "CurTimesPlayed", 0)
            End With
        End Sub

#End Region

    End Class

End Namespace
