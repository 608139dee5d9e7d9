' Seeds default scheduling data for a station that lacks it: a default rule set, a group of
' starter clocks and a default clock assignment set covering every hour of the week.
' CheckCreateDefaultsAsync runs these three stages in order, and the assignment stage uses
' whichever clock the clock stage picked. The clock stage only runs when the station has no clocks
' at all. Each object built here gets a GUID made from a known base plus the four-digit station
' id, and is written with automatic last-modified updating inhibited so its forced date survives.
' Failures show a message box unless silentMode is set; some failures end the method and others
' let it carry on.
Imports System.ComponentModel
Imports System.Runtime.Caching
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.Common6.XMLContent
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.FileStoragePaths
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Rules
Imports GaldeLio.MyriadDatabaseCore6.SpeechShows
Imports GaldeLio.MyriadDatabaseCore6.Stations
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.AttributeTypeInfo
Imports GaldeLio.MyriadPublicData.Core

Namespace Schedule

  Partial Public Class Storage
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Returns without doing anything when no database object is attached; every later stage
    ''' depends on _MyriadDatabase.
    ''' </summary>
    Public Async Function CheckCreateDefaultsAsync(stationId As Integer, fillClockAssignmentWithAdvanced As Boolean, silentMode As Boolean) As Task
      Debug.EnterMethod()
      If _MyriadDatabase Is Nothing Then
        Debug.ExitMethod("No DB Object")
        Exit Function
      End If

      'Check, Create GeneralHour and Advanced GeneralHour Clocks
      Dim stationRulesList = Await ReadStationRulesInformationAsync(stationId, False, silentMode)
      ' A missing list and an empty list both count as "no rule set", so either case creates the
      ' default one.
      If stationRulesList Is Nothing OrElse stationRulesList.Count = 0 Then
        'RuleSet doesn't exist - Create ALL songs WeekDay and ALL6/7 Default Ruleset
        Dim hasRulesPlusFeature As Boolean = Await _MyriadDatabase.IsStationFeatureEnabledAsync(stationId, EnablerCodeFeaturesFlags.SchedulePlus)
        ' The station's SchedulePlus feature flag decides whether the plus rules are included,
        ' both when the rule set is built and in each EnsureHasAllRules call below.
        Dim newRulesPlus As Boolean = hasRulesPlusFeature
        Dim stationInfo = _MyriadDatabase.GetStationInfo(stationId)
        Dim newStationRules = GetNewStationRules(stationId, newRulesPlus, False)
        ' The "0000" format pads the station id to four digits, so station 7 appends "0007" to the
        ' base string; the same pattern builds every GUID in this method.
        newStationRules.Guid = Guid.Parse(DEFAULT_STATIONRULES_KNOWN_GUID_BASE & stationId.ToString("0000"))
        newStationRules.IsDefault = True
        ' With station info the name is quoted and followed by a space, e.g. "'Radio One' ";
        ' without it an empty string is inserted.
        newStationRules.RulesName = String.Format(My.Resources.RuleResources.ValueNoSpaceStationRulesText, If(stationInfo IsNot Nothing, "'" & stationInfo.StationName & "' ", ""))
        newStationRules.LastModifiedDateTimeUtc = New Date(2022, 1, 1) 'Force in date for Linked Sets
        Dim categoriesAttributes = _MyriadDatabase.GetStationAttributes(stationId, MediaItemTypes.SongItem, AttributesTypeEnum.Category, True)
        ' A missing attribute list becomes an empty one, so the lookup below finds nothing and
        ' every song category falls through to receiving all rules.
        If categoriesAttributes Is Nothing Then
          categoriesAttributes = New List(Of StationAttribute)
        End If
        For Each rs In newStationRules.SongCategoriesRuleSet.Values
          Dim rsa = categoriesAttributes.FirstOrDefault(Function(x) x.AttributeNumber = rs.AttributeNumber)
          ' A category whose attribute description ends in "-list" in any letter case, e.g.
          ' "Christmas-List", has all its rules removed; every other category, including one with
          ' no matching attribute, gets the full rule set.
          If rsa IsNot Nothing AndAlso rsa.Description.ToLowerInvariant.EndsWith("-list") Then
            rs.Rules.Clear()
          Else
            rs.EnsureHasAllRules(newRulesPlus)
          End If
        Next
        ' Every song category criterion starts with a weighting of 50.
        For Each kvpar In newStationRules.Settings.SongCategoryCriteria
          kvpar.Value.Weighting = 50
        Next
        'and for ALL LinkedSongCategories
        For Each rs In newStationRules.LinkCategoriesRuleSet.Values
          rs.EnsureHasAllRules(newRulesPlus)
        Next
        For Each kvpar In newStationRules.Settings.LinkCategoryCriteria
          kvpar.Value.Weighting = 50
        Next
        ' Inhibiting the automatic update keeps the fixed last-modified date set above. A failed
        ' write here is reported but does not stop the clock stage.
        Dim writeResult = WriteStationRules(newStationRules, WriteFlags.InhibitAutoUpdateLastModified)
        If writeResult?.FailOrExceptionMessage > "" AndAlso Not silentMode Then
          MessageBox.Show($"{writeResult.FailOrExceptionMessage()}",
                          GetApplicationTitle,
                          MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End If
      End If

      'Check, Create
      Dim clockNames = ReadClockNames(stationId, silentMode)
      ' Nothing means the read failed and the method stops; an empty list means the station has no
      ' clocks yet.
      If clockNames Is Nothing Then
        Debug.ExitMethod("Failed to read any existing Clocks")
        Exit Function
      End If
      Dim generalHourAdvancedClock As Clock = Nothing
      ' The starter clocks are built only when the station has no clocks; a single existing clock
      ' skips all of them.
      If clockNames.Count = 0 Then
        ' The blank hour clock is an advanced, auto-fade clock; if it fails to write, the method
        ' ends before any other clock or the assignment set is created.
        Dim blankHourClock = GetNewClock(stationId)
        If blankHourClock IsNot Nothing Then
          With blankHourClock
            .ClockName = BLANKHOUR_CLOCK_NAME
            .HourMode = ClockInfo.AvailableHourModes.AutoFade
            .ClockType = ClockInfo.ClockTypeEnum.AdvancedClock
            .Guid = Guid.Parse(BLANKHOUR_CLOCK_KNOWN_GUID_BASE & stationId.ToString("0000"))
            .LastModifiedDateTimeUtc = New Date(2022, 1, 1) 'Force in date for Linked Sets backward compatibility
          End With
          Dim writeResult = WriteClock(blankHourClock, WriteFlags.InhibitAutoUpdateLastModified)
          ' When writeResult is Nothing the comparison yields Nothing, which If treats as false,
          ' so only an explicit False result counts as a failure.
          If writeResult?.Result = False Then
            If silentMode = False Then
              MessageBox.Show($"{writeResult.FailOrExceptionMessage()}",
                              GetApplicationTitle,
                              MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End If
            Debug.ExitMethod("Failed to write new Blank Clock")
            Exit Function
          End If
        End If
        Dim generalHourClock = GetNewClock(stationId)
        If generalHourClock IsNot Nothing Then
          With generalHourClock
            .ClockName = GENERALHOUR_CLOCK_NAME
            .HourMode = ClockInfo.AvailableHourModes.AutoFade
            .ClockType = ClockInfo.ClockTypeEnum.SimpleClock
            .Guid = Guid.Parse(GENERALHOUR_CLOCK_KNOWN_GUID_BASE & stationId.ToString("0000"))
            .LastModifiedDateTimeUtc = New Date(2022, 1, 1)
          End With
          Dim writeResult = WriteClock(generalHourClock, WriteFlags.InhibitAutoUpdateLastModified)
          If writeResult?.Result = False Then
            If silentMode = False Then
              MessageBox.Show($"{writeResult.FailOrExceptionMessage()}",
                              GetApplicationTitle,
                              MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End If
            Debug.ExitMethod("Failed to write new General Clock")
            Exit Function
          Else
            ' The simple general hour clock becomes the clock used for the assignment grid unless
            ' the advanced clock replaces it below.
            generalHourAdvancedClock = generalHourClock
          End If
        End If
        Dim generalHourAdvanced = GetNewClock(stationId)
        If generalHourAdvanced IsNot Nothing Then
          With generalHourAdvanced
            .ClockName = GENERALHOURADVANCED_CLOCK_NAME
            .HourMode = ClockInfo.AvailableHourModes.AutoFade
            .Guid = Guid.Parse(GENERALHOURADVANCED_CLOCK_KNOWN_GUID_BASE & stationId.ToString("0000"))
            .LastModifiedDateTimeUtc = New Date(2022, 1, 1)
            .ClockType = ClockInfo.ClockTypeEnum.SimpleClock
            ' The clock is created as simple and then converted, using the database, into an
            ' advanced clock.
            .ConvertToAdvancedClock(_MyriadDatabase)
          End With
          Dim writeResult = WriteClock(generalHourAdvanced, WriteFlags.InhibitAutoUpdateLastModified)
          ' A failed write of the advanced clock is reported but does not stop the method.
          If writeResult?.Result = False Then
            If silentMode = False Then
              MessageBox.Show($"{writeResult.FailOrExceptionMessage()}",
                              GetApplicationTitle,
                              MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End If
          End If
          ' When fillClockAssignmentWithAdvanced is set, the advanced clock takes the place of the
          ' simple general hour clock in the assignment grid.
          If fillClockAssignmentWithAdvanced Then
            generalHourAdvancedClock = generalHourAdvanced
          End If
        End If

        'Now create News Sequence
        Dim newsSequence = GetNewClock(stationId)
        ' The news sequence is a live-assist advanced clock. Its items are, in order: jingles
        ' whose notes describe their roles, pauses and audio-file items holding media ids 1 to 4,
        ' and a final audio item.
        If newsSequence IsNot Nothing Then
          With newsSequence
            .ClockName = My.Resources.DatabaseResources.NewsSequenceText
            .HourMode = ClockInfo.AvailableHourModes.LiveAssist
            .Guid = Guid.Parse(NEWSSEQUENCE_CLOCK_KNOWN_GUID_BASE & stationId.ToString("0000"))
            .LastModifiedDateTimeUtc = New Date(2022, 1, 1)
            .ClockType = ClockInfo.ClockTypeEnum.AdvancedClock

            Dim newsInJingle As New LogItem With {.ItemType = MyriadItemTypes.Jingle, .ItemStatus = LogItemStatusEnum.Good}
            newsInJingle.Notes.Add(New ItemNote("News in Jingle", NoteType.NotesTypeEnum.Description))
            .ClockItems.Add(newsInJingle)
            Dim newsSource As New LogItem With {.ItemType = MyriadItemTypes.AudioFile, .MediaId = 1, .ItemStatus = LogItemStatusEnum.Good}
            .ClockItems.Add(newsSource)
            Dim newsOutJingle As New LogItem With {.ItemType = MyriadItemTypes.Jingle, .ItemStatus = LogItemStatusEnum.Good}
            newsOutJingle.Notes.Add(New ItemNote("News audio", NoteType.NotesTypeEnum.Description))
            .ClockItems.Add(newsOutJingle)
            Dim weatherOutStab As New LogItem With {.ItemType = MyriadItemTypes.Pause, .MediaId = 2, .ItemStatus = LogItemStatusEnum.Good}
            .ClockItems.Add(weatherOutStab)
            Dim newsOutJingleWeatherIn As New LogItem With {.ItemType = MyriadItemTypes.Jingle, .ItemStatus = LogItemStatusEnum.Good}
            newsOutJingleWeatherIn.Notes.Add(New ItemNote("News out Jingle/Weather in", NoteType.NotesTypeEnum.Description))
            .ClockItems.Add(newsOutJingleWeatherIn)
            Dim weatherSource As New LogItem With {.ItemType = MyriadItemTypes.AudioFile, .MediaId = 3, .ItemStatus = LogItemStatusEnum.Good}
            .ClockItems.Add(weatherSource)
            Dim weatherTextItem As New LogItem With {.ItemType = MyriadItemTypes.Jingle, .ItemStatus = LogItemStatusEnum.Good}
            ' This note holds the literal text "<Weather.txt>" as the item's description.
            weatherTextItem.Notes.Add(New ItemNote("<Weather.txt>", NoteType.NotesTypeEnum.Description))
            .ClockItems.Add(weatherTextItem)
            Dim weatherOutJingle As New LogItem With {.ItemType = MyriadItemTypes.Jingle, .ItemStatus = LogItemStatusEnum.Good}
            weatherOutJingle.Notes.Add(New ItemNote("Weather out stab", NoteType.NotesTypeEnum.Description))
            .ClockItems.Add(weatherOutJingle)
            Dim nextMusic As New LogItem With {.ItemType = MyriadItemTypes.AudioFile, .MediaId = 4, .ItemStatus = LogItemStatusEnum.Good}
            .ClockItems.Add(nextMusic)

          End With
          ' A failed write of the news sequence is reported but the method continues.
          Dim writeResult = WriteClock(newsSequence, WriteFlags.InhibitAutoUpdateLastModified)
          If writeResult?.Result = False Then
            If silentMode = False Then
              MessageBox.Show($"{writeResult.FailOrExceptionMessage()}",
                              GetApplicationTitle,
                              MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End If
          End If
        End If

        'Now create SecondVersion of GeneralHourAdvanced with News
        Dim existingClock = If(generalHourAdvanced IsNot Nothing AndAlso newsSequence IsNot Nothing, Await ReadClockAsync(generalHourAdvanced.ClockReference, Nothing, 0, False, True), Nothing)
        ' The advanced clock is reread from storage by its clock reference, and only when both it
        ' and the news sequence were built. A failed read leaves existingClock as Nothing and
        ' skips this step.
        If existingClock IsNot Nothing Then
          With existingClock
            ' Clearing the reference and giving the copy its own GUID and name make it distinct
            ' from the advanced clock it was read from.
            .ClockReference = 0
            .Guid = Guid.Parse(GENERALHOURADVANCED_WITHNEWS_CLOCK_KNOWN_GUID_BASE & stationId.ToString("0000"))
            Dim newsSequenceItem As New LogItem With {.ItemType = MyriadItemTypes.LinkMultipleLogs, .ItemStatus = LogItemStatusEnum.Good}
            ' Information(1) holds the news sequence's clock reference. Inserting the item at
            ' index 0 makes the news link the first item of the hour.
            newsSequenceItem.Information(1) = newsSequence.ClockReference
            .ClockItems.Insert(0, newsSequenceItem)
            .ClockName = GENERALHOURADVANCED_CLOCK_NAME & " (with News)"
          End With
          Dim writeResult = WriteClock(existingClock, WriteFlags.InhibitAutoUpdateLastModified)
          If writeResult?.Result = False Then
            If silentMode = False Then
              MessageBox.Show($"{writeResult.FailOrExceptionMessage()}",
                              GetApplicationTitle,
                              MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End If
          End If
        End If
      End If


      ' Set reference 0 is read for this station; Nothing means the read failed, and the method
      ' stops without touching assignments.
      Dim clockAssignmentSet = Await ReadClockAssignmentSetAsync(0, stationId, silentMode)
      If clockAssignmentSet Is Nothing Then
        Debug.ExitMethod("Failed to read any existing Clocks")
        Exit Function
      End If

      With clockAssignmentSet
        ' The set is filled only when it has no reference or no items, so an existing populated
        ' set is never changed.
        If .SetReference = 0 OrElse
           .ClockAssignmentItems.Count = 0 Then
          .Guid = Guid.Parse(DEFAULT_CLOCKASSIGNMENTSGRID_KNOWN_GUID_BASE & stationId.ToString("0000"))
          .StationId = stationId
          .IsDefault = True
          .LastModifiedDateTimeUtc = New Date(2022, 1, 1)
          .SetName = "Default Clock Assignment Set"
          ' Without a chosen clock that has a positive reference, no items are added and the set
          ' is not written.
          If generalHourAdvancedClock IsNot Nothing AndAlso generalHourAdvancedClock.ClockReference > 0 Then
            Dim cinfo = New ClockInfo(generalHourAdvancedClock)
            ' Seven days times 24 hours adds 168 items. Days are passed zero-based, so day 1 hour
            ' 0 maps to (0, 0) and day 7 hour 23 maps to (6, 23).
            For day As Integer = 1 To 7
              For hour As Integer = 0 To 23
                ' Every item shares one ClockInfo and takes the set's current SetReference, which
                ' may still be 0 for a set that had not been stored yet.
                .ClockAssignmentItems.Add(New ClockAssignmentItem(.SetReference, GetHourDateTimeFromDayAndHour(day - 1, hour), cinfo))
              Next
            Next

            ' As with the other writes, last-modified updating is inhibited here.
            Dim writeSetResult = Await WriteClockAssignmentSetAsync(clockAssignmentSet, WriteFlags.InhibitAutoUpdateLastModified)
            ' A failure is shown only when it carries a message and silentMode is off, and it
            ' always ends the method early.
            If writeSetResult?.Result = False Then
              If silentMode = False Then
                If writeSetResult?.FailOrExceptionMessage > "" Then
                  MessageBox.Show($"{writeSetResult.FailOrExceptionMessage()}",
                                  GetApplicationTitle,
                                  MessageBoxButton.OK, MessageBoxImage.Exclamation)
                End If
              End If
              Debug.ExitMethod("Failed to write Assignment set")
              Exit Function
            End If
          End If
        End If
      End With

      ' Reached when every stage finished or was skipped because its data already existed.
      Debug.ExitMethod()
    End Function

  End Class

End Namespace
