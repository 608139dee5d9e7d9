' Saves a Clock to SQL Server and reads clock-assignment data for a station. WriteClockInternal
' first resolves each clock line's cross-references between numeric references and text
' references. It then upserts the Clocks row to get the clock reference, stamps that reference
' onto the song and link rule sets, and replaces their ScheduleRules rows. Finally it clears the
' ClockItems rows and rewrites them, but only for advanced clocks. Every statement runs on one
' connection from _MyriadDatabase, and no transaction is opened here, so an early return leaves
' whatever was already written in place.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Rules
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPublicData.Core
Imports Newtonsoft.Json

Namespace Schedule
Partial Public Class Storage
   Implements INotifyPropertyChanged
#Region "Loading & Writing"

#Region "Writing"

   ''' <summary>
   ''' Write a <see cref="Clock"/> to the database
   ''' </summary>
   ''' <remarks>Also writes the ClockItems for the Clock</remarks>
   Friend Function WriteClockInternal(clock As Clock, flags As WriteFlags) As BooleanResult
      ' Failures come back as a BooleanResult carrying a FailMessage, and exceptions are caught by
      ' the Try blocks below rather than passed on. Each return is preceded by an ExitMethod that
      ' pairs with this EnterMethod.
      EnterMethod(DebugMode.Database, $"Writing Clock '{clock?.ClockName}'")

      If _MyriadDatabase Is Nothing Then
         ExitMethod(DebugMode.Database, "No database object") : Return New BooleanResult(False) With {.FailMessage = My.Resources.DatabaseResources.NoDatabaseObjectText}
      End If

      If clock Is Nothing Then
         ExitMethod(DebugMode.Database, "No Clock object") : Return New BooleanResult(False) With {.FailMessage = My.Resources.DatabaseResources.NoClockObjectText}
      End If

      With clock
         Try
            ' A blank or whitespace-only name is rejected before any database work, so nothing is
            ' written.
            If String.IsNullOrWhiteSpace(.ClockName) Then
               ExitMethod(DebugMode.Database, "Clock has no Name") : Return New BooleanResult(False) With {.FailMessage = My.Resources.DatabaseResources.ClockHasNoNameSpecifiedText}
            End If

            'Convert named rules to refs for database writing
            For lineNumber = 1 To .ClockItems.Count
               ' Lines are walked by position and each item is edited in place, so after the call
               ' the caller's ClockItems hold the resolved values. This loop sits inside the outer
               ' Try, so an exception from a lookup is reported with the connection-failure
               ' message.
               With .ClockItems(lineNumber - 1)
                  Select Case .ItemType
                     Case MyriadItemTypes.StationClockReference
                        ' Information(1) holds the numeric clock reference. When it is 0 and
                        ' ItemReference has text, the number is looked up from that text. When the
                        ' number is set but ItemReference is blank, the guid is looked up and
                        ' stored as text. If both are set or both are empty, the item is left
                        ' unchanged.
                        If .Information(1) = 0 AndAlso
                              .ItemReference > "" Then
                           .Information(1) = ReadClockReference(.ItemReference, True)
                        ElseIf .Information(1) > 0 AndAlso
                              String.IsNullOrWhiteSpace(.ItemReference) Then
                           Dim itemGuid = ReadClockGuid(CInt(.Information(1)), True)
                           ' A lookup that finds nothing returns Guid.Empty, and in that case
                           ' ItemReference is left blank.
                           If itemGuid <> Guid.Empty Then
                              .ItemReference = itemGuid.ToString
                           End If
                        End If
                     ' Uses the same two-way resolution as the clock case above, but against
                     ' station rules sets instead of clocks.
                     Case MyriadItemTypes.ClockAssignmentItem
                        If .Information(1) = 0 AndAlso
                              .ItemReference > "" Then
                           .Information(1) = ReadStationRulesReference(.ItemReference, True)
                        ElseIf .Information(1) > 0 AndAlso
                              String.IsNullOrWhiteSpace(.ItemReference) Then
                           Dim itemGuid = ReadStationRulesGuid(CInt(.Information(1)), True)
                           If itemGuid <> Guid.Empty Then
                              .ItemReference = itemGuid.ToString
                           End If
                        End If
                  End Select
               End With
            Next

            Using SQLconnection = _MyriadDatabase.GetNewDbConnection(False)

               ' The upsert keys on ClockReference. A reference not present in Clocks inserts a
               ' new row and returns its identity through SCOPE_IDENTITY; otherwise the row is
               ' updated and the same reference is returned. Either way the scalar is the clock's
               ' reference: for example, a new clock with reference 0 might come back as 57, while
               ' an existing clock 12 returns 12.
               Dim s = <sql>
IF NOT EXISTS(SELECT TOP 1 1 FROM [Clocks] 
  WHERE ClockReference=@ClockReference  )
   BEGIN 
      INSERT INTO [Clocks] (StationId,  ClockName, Mode, Type, StationRulesReference, BackColor, TextColor, Settings, Guid, LastModifiedDateUtc, ItemStatus, ShowTitle, ShowPresenters)
             VALUES        (@StationId,@ClockName,@Mode,@Type,@StationRulesReference,@BackColor,@TextColor,@Settings,@Guid,@LastModifiedDateUtc,@ItemStatus,@ShowTitle,@ShowPresenters)
      SELECT CAST(SCOPE_IDENTITY() AS int)
   END
ELSE
   BEGIN
      UPDATE [Clocks]
             SET Stationid=@StationId,ClockName=@ClockName,Mode=@Mode,Type=@Type,StationRulesReference=@StationRulesReference,BackColor=@BackColor,TextColor=@TextColor, [Settings] = @Settings,
                        Guid=@Guid, LastModifiedDateUtc=@LastModifiedDateUtc, ItemStatus=@ItemStatus, ShowTitle=@ShowTitle,ShowPresenters=@ShowPresenters
             WHERE ClockReference=@ClockReference 
      SELECT @ClockReference
   END
</sql>

               Append($"Trying to update Clock '{ .ClockName}'", DebugMode.Database)

               ' With InhibitAutoUpdateLastModified set, the timestamp the caller already holds is
               ' saved unchanged. Otherwise the clock object itself is stamped with the current
               ' UTC time before the parameter is bound.
               If (flags And WriteFlags.InhibitAutoUpdateLastModified) = 0 Then
                  .LastModifiedDateTimeUtc = DateTime.UtcNow
               End If

               Using cmd As New SqlCommand(s.Value,
                                           SQLconnection)
                  cmd.Parameters.Add("@ClockReference", SqlDbType.Int).Value = .ClockReference
                  cmd.Parameters.Add("@StationId", SqlDbType.Int).Value = .StationId
                  cmd.Parameters.Add("@ClockName", SqlDbType.NVarChar).Value = .ClockName
                  cmd.Parameters.Add("@Mode", SqlDbType.Int).Value = .HourMode
                  cmd.Parameters.Add("@Type", SqlDbType.Int).Value = .ClockType
                  cmd.Parameters.Add("@StationRulesReference", SqlDbType.Int).Value = .StationRulesReference
                  ' A missing BackColor is stored as NULL. A present one is written as
                  ' invariant-culture text, so the stored value does not depend on the machine's
                  ' locale. TextColor is always written as NULL.
                  cmd.Parameters.Add("@BackColor", SqlDbType.NVarChar).Value = If(.BackColor Is Nothing,
                                                                                  CObj(DBNull.Value),
                                                                                  .BackColor.Value.ToString(System.Globalization.CultureInfo.InvariantCulture))
                  cmd.Parameters.Add("@TextColor", SqlDbType.NVarChar).Value = DBNull.Value

                  ' Credentials on the simulcast log location are encrypted only for the JSON
                  ' snapshot below and decrypted right after it. The stored JSON is therefore
                  ' serialized from the encrypted state, while the in-memory clock goes back to
                  ' plain credentials for the caller. Exceptions in either step are caught and
                  ' serialization continues.
                  Try
                     If clock.Settings.SimulcastLogFilesLocation IsNot Nothing AndAlso Not clock.Settings.SimulcastLogFilesLocation.CredentialsEncrypted Then
                        clock.Settings.SimulcastLogFilesLocation.EncryptCredentials()
                     End If
                  Catch ex As Exception

                  End Try
                  cmd.Parameters.Add("@Settings", SqlDbType.NVarChar).Value = JsonConvert.SerializeObject(clock.Settings)
                  Try
                     If clock.Settings.SimulcastLogFilesLocation IsNot Nothing AndAlso clock.Settings.SimulcastLogFilesLocation.CredentialsEncrypted Then
                        clock.Settings.SimulcastLogFilesLocation.DecryptCredentials()
                     End If
                  Catch ex As Exception

                  End Try
                  ' Guid.Empty is saved as NULL, and ShowTitle below does the same for Nothing.
                  ' ShowPresenters is flattened to one comma-separated string, so {"A","B"}
                  ' becomes "A,B".
                  cmd.Parameters.Add("@Guid", SqlDbType.UniqueIdentifier).Value = If(.Guid.Equals(Guid.Empty),
                                                                                     DBNull.Value,
                                                                                     CObj(.Guid))
                  cmd.Parameters.Add("@ItemStatus", SqlDbType.Int).Value = .ItemStatus
                  cmd.Parameters.Add("@LastModifiedDateUtc", SqlDbType.DateTime).Value = .LastModifiedDateTimeUtc
                  cmd.Parameters.Add("@ShowTitle", SqlDbType.NVarChar).Value = If(.ShowTitle IsNot Nothing, CObj(.ShowTitle), DBNull.Value)
                  cmd.Parameters.Add("@ShowPresenters", SqlDbType.NVarChar).Value = String.Join(",", .ShowPresenters)

                  Try
                     ' The scalar from the upsert is the clock reference. A result of 0 is treated
                     ' as a failed write and returns early, before any rules or lines are touched.
                     Dim newClockReference = CInt(DatabaseMethods.ExecuteScalarRetry(cmd, 5, 10))

                     If newClockReference = 0 Then
                        Append("failed to update/insert Clock somehow", DebugMode.Database)
                        Dim failText = ReportError(String.Format(My.Resources.DatabaseResources.AddingNewClock0ToDatabaseText,
                                                                 .ClockName))
                        ExitMethod(DebugMode.Database, "Failed to write") : Return New BooleanResult(False) With {.FailMessage = failText}
                     End If

                     ' Only a new clock (reference 0) takes the identity returned by the insert;
                     ' an existing reference is kept. Every later statement uses this reference.
                     If clock.ClockReference = 0 Then clock.ClockReference = newClockReference

                     'Initialize the Clock Reference on the Category Rules
                     For Each clockRuleSet In clock.SongCategoryRules.Values
                        ' Each song and link rule set is stamped with the clock reference, so
                        ' WriteRuleSetsToConnection saves them under this clock. This must come
                        ' after the assignment above, or a new clock's rules would be saved under
                        ' 0.
                        clockRuleSet.SetReference = clock.ClockReference
                     Next
                     For Each clockRuleSet In clock.LinkCategoryRules.Values
                        clockRuleSet.SetReference = clock.ClockReference
                     Next

                     'Write the Rules
                     For Each itemType In {MyriadItemTypes.Song, MyriadItemTypes.LinkRules}
                        'Remove any existing Rules
                        Using cmdRemoveRules = New SqlCommand("DELETE FROM ScheduleRules WHERE StationId=@stationId AND SetType=@SetType AND SetReference=@SetReference AND ItemType=@ItemType",
                                                              SQLconnection)
                           ' Existing rules for this station, clock and item type are deleted
                           ' first, so the write below replaces them instead of adding duplicates.
                           ' The surrounding loop handles songs first, then links. A failed delete
                           ' is only reported, and the write still goes ahead.
                           cmdRemoveRules.Parameters.AddWithValue("@StationId", .StationId)
                           cmdRemoveRules.Parameters.AddWithValue("@SetType", 2001)
                           cmdRemoveRules.Parameters.AddWithValue("@SetReference", .ClockReference)
                           cmdRemoveRules.Parameters.AddWithValue("@ItemType", CInt(itemType))
                           Try

                              Dim removed = DatabaseMethods.ExecuteNonQueryRetry(cmdRemoveRules, 5, 250) <> 0
                           Catch ex As Exception
                              ReportError($"removing the existing Clock Category Rules for Clock {.ClockReference}", ex)
                           End Try
                        End Using

                        'Write the New Rules
                        Dim ruleSets As List(Of RuleSet) = Nothing
                        ' Song rule sets come from SongCategoryRules and link rule sets from
                        ' LinkCategoryRules. If writing them fails, that result is returned at
                        ' once, leaving the clock row and any rules already written in place.
                        Select Case itemType
                           Case MyriadItemTypes.Song
                              ruleSets = .SongCategoryRules.Values.ToList
                           Case MyriadItemTypes.LinkRules
                              ruleSets = .LinkCategoryRules.Values.ToList
                        End Select

                        Dim result = WriteRuleSetsToConnection(clock.StationId,
                                                               ruleSets,
                                                               SQLconnection)
                        If result Is Nothing OrElse Not result.Result Then
                           ExitMethod(DebugMode.Database, "Failed to write Rule Sets") : Return result
                        End If
                     Next

                     ' All existing lines for the clock are removed before any are inserted. If
                     ' this delete fails, the method returns without inserting, so the old lines
                     ' stay.
                     Using cmdClearProgramLines As New SqlCommand("DELETE FROM ClockItems WHERE ClockReference=@ClockReference", SQLconnection)
                        cmdClearProgramLines.Parameters.AddWithValue("@ClockReference", .ClockReference)
                        Try
                           cmdClearProgramLines.ExecuteScalar()
                        Catch ex As Exception
                           Dim errorText = ReportError(String.Format("removing the existing Clock lines for '{0}'", clock.ClockName),
                                                       ex)

                           ExitMethod(DebugMode.Database, "Failed") : Return New BooleanResult(ex) With {.FailMessage = errorText}
                        End Try
                     End Using

                     ' Only advanced clocks get their lines inserted again. For any other clock
                     ' type, the lines were just deleted and none are written back.
                     If clock.ClockType = ClockInfo.ClockTypeEnum.AdvancedClock Then

                        Dim sql = "INSERT INTO [dbo].[ClockItems]
           ([ClockReference]
           ,[LineNumber]
           ,[Type]
           ,[MediaID]
           ,[ItemReference]
           ,[ReferenceDateUtc]
           ,[ReferenceLength]
           ,[Information1]
           ,[Information2]
           ,[Information3]
           ,[Information4]
           ,[Information5]
           ,[Information6]
           ,[InformationString1]
           ,[InformationString2]
           ,[InformationString3]
           ,[InformationString4]
           ,[InformationString5]
           ,[InformationString6]
           ,[Settings]
           ,[ChainType])
     VALUES
           (@ClockReference
           ,@LineNumber
           ,@Type
           ,@MediaID
           ,@ItemReference
           ,@ReferenceDateUtc
           ,@ReferenceLength
           ,@Information1
           ,@Information2
           ,@Information3
           ,@Information4
           ,@Information5
           ,@Information6
           ,@InformationString1
           ,@InformationString2
           ,@InformationString3
           ,@InformationString4
           ,@InformationString5
           ,@InformationString6
           ,@Settings
           ,@ChainType)
"

                        ' One command is built with placeholder values and reused for every line,
                        ' with only each parameter's Value reset per line. Every parameter named
                        ' in the SQL must be added here first, or the per-line lookups by name
                        ' below would fail.
                        Using cmdAddLine As New SqlCommand(sql,
                                                           SQLconnection)
                           cmdAddLine.Parameters.Add("@ClockReference", SqlDbType.Int).Value = .ClockReference
                           cmdAddLine.Parameters.Add("@LineNumber", SqlDbType.Int).Value = 0
                           cmdAddLine.Parameters.Add("@Type", SqlDbType.Int).Value = 0
                           cmdAddLine.Parameters.Add("@MediaID", SqlDbType.Int).Value = DBNull.Value
                           cmdAddLine.Parameters.Add("@ItemReference", SqlDbType.NVarChar).Value = DBNull.Value
                           cmdAddLine.Parameters.Add("@ReferenceDateUtc", SqlDbType.DateTime2).Value = DBNull.Value
                           cmdAddLine.Parameters.Add("@ReferenceLength", SqlDbType.Float).Value = DBNull.Value
                           For j = 1 To 6
                              cmdAddLine.Parameters.Add("@Information" & j.ToInvariantString, SqlDbType.Float).Value = DBNull.Value
                              cmdAddLine.Parameters.Add("@InformationString" & j.ToInvariantString, SqlDbType.NVarChar).Value = DBNull.Value
                           Next
                           cmdAddLine.Parameters.Add("@Settings", SqlDbType.NVarChar).Value = ""
                           cmdAddLine.Parameters.Add("@ChainType", SqlDbType.Int).Value = 0

                           For lineNumber = 1 To clock.ClockItems.Count
                              Dim clockItem = clock.ClockItems(lineNumber - 1)
                              With clockItem
                                 cmdAddLine.Parameters("@LineNumber").Value = lineNumber
                                 cmdAddLine.Parameters("@Type").Value = .ItemType
                                 ' Zero media ids, blank references and Date.MinValue dates are
                                 ' stored as NULL instead of those values.
                                 cmdAddLine.Parameters("@MediaID").Value = If(.MediaId = 0, DBNull.Value, CObj(.MediaId))
                                 cmdAddLine.Parameters("@ItemReference").Value = If(String.IsNullOrWhiteSpace(.ItemReference), DBNull.Value, CObj(.ItemReference))
                                 cmdAddLine.Parameters("@ReferenceDateUtc").Value = If(.ReferenceDateTimeUtc = Date.MinValue, DBNull.Value, CObj(.ReferenceDateTimeUtc))
                                 ' Only Live items carry a length, saved as total seconds (a
                                 ' 90-second TimeSpan is stored as 90). All other item types get
                                 ' NULL.
                                 Select Case .ItemType
                                    Case MyriadItemTypes.Live
                                       cmdAddLine.Parameters("@ReferenceLength").Value = .ReferenceLength.TotalSeconds
                                    Case Else
                                       cmdAddLine.Parameters("@ReferenceLength").Value = DBNull.Value
                                 End Select

                                 ' For link and rule item types, the scheduler attributes are
                                 ' copied into Information slots before the slots are saved. This
                                 ' overwrites whatever those slots held on the in-memory item.
                                 Select Case .ItemType
                                    Case MyriadItemTypes.Link, MyriadItemTypes.SongRules, MyriadItemTypes.LinkRules, MyriadItemTypes.LinkCategoryReference, MyriadItemTypes.LinkClockReference
                                       If .SchedulerSettings IsNot Nothing AndAlso .SchedulerSettings.ItemAttributes IsNot Nothing Then

                                          ' Each attribute type from Rotation up to enum value 4
                                          ' is written to Information(1 + its enum value). A
                                          ' missing attribute, or a number of 0 or below, becomes
                                          ' -1, except that a Rotation of -2 or -101 is kept as it
                                          ' is. A positive number is copied, so an attribute
                                          ' number of 3 is saved as 3 and 0 is saved as -1.
                                          For attribType As AttributeTypeInfo.AttributesTypeEnum = AttributeTypeInfo.AttributesTypeEnum.Rotation To CType(4, AttributeTypeInfo.AttributesTypeEnum)
                                             Dim attrib = (From anAtt In .SchedulerSettings.ItemAttributes
                                                           Where anAtt.AttributeType = attribType).FirstOrDefault
                                             If attrib Is Nothing Then
                                                'doesn't exist
                                                .Information(1 + attribType) = -1
                                             ElseIf attribType = AttributeTypeInfo.AttributesTypeEnum.Rotation AndAlso
                                                   DirectCast(attrib, SimpleItemAttribute).AttributeNumber = -2 Then
                                                'unlimited
                                                .Information(1 + attribType) = -2
                                             ElseIf attribType = AttributeTypeInfo.AttributesTypeEnum.Rotation AndAlso
                                                   DirectCast(attrib, SimpleItemAttribute).AttributeNumber = -101 Then
                                                'none set - default
                                                .Information(1 + attribType) = -101
                                             ElseIf DirectCast(attrib, SimpleItemAttribute).AttributeNumber <= 0 Then
                                                'doesn't exist
                                                .Information(1 + attribType) = -1
                                             Else
                                                .Information(1 + attribType) = DirectCast(attrib, SimpleItemAttribute).AttributeNumber
                                             End If
                                          Next
                                       End If
                                 End Select
                                 ' Zero values and blank strings in the six Information slots are
                                 ' stored as NULL. The -1, -2 and -101 markers set above are
                                 ' therefore kept, but a 0 is not.
                                 For i = 1 To 6
                                    cmdAddLine.Parameters("@Information" & i.ToInvariantString).Value = If(.Information(i).Equals(0.0F), DBNull.Value, CObj(.Information(i)))
                                    cmdAddLine.Parameters("@InformationString" & i.ToInvariantString).Value = If(String.IsNullOrWhiteSpace(.InformationString(i)), DBNull.Value, CObj(.InformationString(i)))
                                 Next

                                 ' Per-line extra settings are gathered from the item into
                                 ' ClockItemSettings. They are serialized with default values
                                 ' ignored, so properties still at their defaults do not appear in
                                 ' the stored JSON.
                                 Dim cis As New ClockItemSettings
                                 cis.ReadFromLogItem(clockItem)
                                 cmdAddLine.Parameters("@Settings").Value = JsonConvert.SerializeObject(cis, New JsonSerializerSettings() With {.DefaultValueHandling = DefaultValueHandling.Ignore})

                                 cmdAddLine.Parameters("@ChainType").Value = .ChainType

                                 Try

                                    ' A failed insert is reported and the loop moves on, so one
                                    ' bad line does not stop the remaining lines from being
                                    ' written.
                                    Dim added = DatabaseMethods.ExecuteNonQueryRetry(cmdAddLine, 5, 250) <> 0
                                 Catch ex As Exception
                                    ReportError($"adding Clock line {lineNumber} for '{clock.ClockName}'", ex)
                                 End Try
                              End With
                           Next

                        End Using
                     End If

                     ' Success is returned once the clock row, rules and lines have been
                     ' processed, even if some rule deletes or line inserts failed and were only
                     ' reported.
                     ExitMethod(DebugMode.Database, "Success") : Return New BooleanResult(True)

                  Catch ex As Exception
                     ' An exception from the upsert onward ends up here and returns a failed
                     ' result that carries the exception.
                     Dim errorText = ReportError(String.Format(My.Resources.DatabaseResources.AddingNewClock0ToDatabaseText,
                                                               .ClockName),
                                                 ex)
                     ExitMethod(DebugMode.Database, "Failed to write (with exception)") : Return New BooleanResult(ex) With {.FailMessage = errorText}
                  End Try

               End Using

            End Using

         Catch ex As Exception
            ' Any exception not caught further in, including one from getting the connection or
            ' from the reference lookups above, returns a failed result worded as a connection
            ' failure.
            Dim errorText = ReportError(String.Format(My.Resources.DatabaseResources.GettingConnectionToDatabaseToSaveClock0Text,
                                                      .ClockName),
                                        ex)
            ExitMethod(DebugMode.Database, "Failed to connect (with exception)") : Return New BooleanResult(ex) With {.FailMessage = errorText}
         End Try
      End With
   End Function

#End Region

   ''' <summary>
   ''' Builds a ClockAssignmentItem from the reader's current row, passing SafeItem a fallback for
   ''' each column (0 or Date.MinValue). The ClockReference column is read twice: once for the item
   ''' and once for a new ClockInfo that holds only that reference.
   ''' </summary>
   Private Function FillClockAssignmentItemFromReader(reader As SqlDataReader) As ClockAssignmentItem
      Dim retVal = New ClockAssignmentItem With {.SetReference = DatabaseMethods.SafeItem(reader, "SetReference", 0),
         .HourDateTimeUtc = DatabaseMethods.SafeItem(reader, "HourDateTimeUtc", Date.MinValue),
         .ClockReference = DatabaseMethods.SafeItem(reader, "ClockReference", 0),
         .ClockInfo = New ClockInfo With {.ClockReference = DatabaseMethods.SafeItem(reader, "ClockReference", 0)}}

      Return retVal

   End Function

#End Region

   ''' <summary>
   ''' Fallbacks: with no database object the result is Nothing, which for an Integer is 0. A
   ''' negative station id returns -1 without running a query. An exception from the query returns
   ''' 1, and an exception from getting the connection returns 0.
   ''' </summary>
   Public Function ReadDefaultClockAssignmentSetReference(stationId As Integer, silentMode As Boolean) As Integer

      If _MyriadDatabase Is Nothing Then Return Nothing

      If stationId < 0 Then Return -1

      Try
         Using connection = _MyriadDatabase.GetNewDbConnection(False)
            ' Asks for the station's set flagged IsDefault. The scalar result is converted with
            ' CInt, and both error handlers pass silentMode through to ReportError.
            Using cmd As New SqlCommand("SELECT SetReference FROM ClockAssignmentSets WHERE StationId=@StationId AND IsDefault=@IsDefault", connection)
               cmd.Parameters.AddWithValue("@StationId", stationId)
               cmd.Parameters.AddWithValue("@IsDefault", True)

               Try
                  Return CInt(DatabaseMethods.ExecuteScalarRetry(cmd, 5, 250))
               Catch ex As Exception
                  ReportError(String.Format(My.Resources.DatabaseResources.ReadingDefaultClockAssignmentSetForStation0Text,
                                            stationId),
                              ex,
                              silentMode)
                  Return 1
               End Try
            End Using
         End Using
      Catch ex As Exception
         ReportError(String.Format(My.Resources.DatabaseResources.GettingConnectionToDatabaseToReadDefaultClockAssignmentSetForStation0Text,
                                   stationId),
                     ex,
                     silentMode)
         Return Nothing
      End Try
   End Function

End Class
End Namespace
