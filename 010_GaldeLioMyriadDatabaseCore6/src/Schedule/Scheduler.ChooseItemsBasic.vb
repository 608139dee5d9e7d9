Imports System.Data.SqlClient
Imports System.Threading

Imports GaldeLio.Common6
Imports GaldeLio.Common6.ModFileAccess
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.icyText
Imports GaldeLio.MyriadCore6.Comparer
Imports GaldeLio.MyriadCore6.Splits
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Rules
Imports GaldeLio.MyriadDatabaseCore6.My.Resources
Imports Newtonsoft.Json

Namespace Schedule
Partial Public Class Scheduler
   Implements ComponentModel.INotifyPropertyChanged

   ''' <summary>
   ''' Builds the item list for one clock hour and returns it. Returns Nothing if there is no
   ''' database, no params or no clock, if cancelled between categories, if a simple clock ends up
   ''' with no song slots, or if anything throws inside the outer Try. Cancellation returns Nothing
   ''' rather than throwing.
   ''' </summary>
   ''' <summary>
   ''' As ChooseItemsBasicAsync, but the clock is only copied into the hour: song and link slots stay
   ''' for the category passes to fill (ChooseClockItemsParams.ScheduleCopyOnly).
   ''' </summary>
   Friend Function ScheduleCopyAsync(ByVal params As ChooseItemsParams, ByVal schedulePlus As Boolean, ByVal ct As CancellationToken) As Task(Of LogItemsList)
      Return ChooseItemsBasicAsync(params, ct, True, schedulePlus)
   End Function

   Public Async Function ChooseItemsBasicAsync(ByVal params As ChooseItemsParams, ByVal ct As CancellationToken, Optional scheduleCopyOnly As Boolean = False, Optional schedulePlusMode As Boolean? = Nothing) As Task(Of LogItemsList)

      ___BRDebug.EnterMethod2(DebugMode.Method, "", "ChooseItemsBasicAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\Scheduling\Scheduler.vb", 1465)

      If _ScheduleStorage?.MyriadDatabase Is Nothing Then
         ___BRDebug.ExitMethod2(DebugMode.Method, "No instantTrack/db object", "ChooseItemsBasicAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\Scheduling\Scheduler.vb", 1468)
         Return Nothing
      End If

      If params Is Nothing Then
         ___BRDebug.ExitMethod2(DebugMode.Method, "No params", "ChooseItemsBasicAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\Scheduling\Scheduler.vb", 1473)
         Return Nothing
      End If

      If params.Clock Is Nothing Then
         ___BRDebug.ExitMethod2(DebugMode.Method, "No params clock", "ChooseItemsBasicAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\Scheduling\Scheduler.vb", 1477)
         Return Nothing
      End If

      ___BRDebug.Append(String.Format("StationID: {0}, AttributesStationID: {1}, Clock: {2}", params.StationId, params.AttributesStationId, params.Clock?.ClockName), DebugMode.Method, DebugIndent.None)

      ' clear rule caches
      Me.ClearCachesAndRules()

      '---  Start Metric Tracking ---
      Dim properties As Generic.Dictionary(Of String, String) = params.Clock.GetMetricsProperties()
      Dim metrics As Generic.Dictionary(Of String, Double) = params.Clock.GetMetricsMetrics()
      Dim timetaken As Stopwatch = Stopwatch.StartNew()

      '----- MAIN CHOOSE ITEMS CODE

      ' CLOCK BASED CODE FOR DEL & REP VIA TEXT

      Dim CallersDatabase As MyriadDatabase = _ScheduleStorage.MyriadDatabase
      Dim routineLoopEntries As List(Of SplitGroup) = Nothing

      Try
         Using cn As SqlClient.SqlConnection = Await CallersDatabase.GetNewDbConnectionAsync(False)

            Dim localDeleteLog As MyriadLog = CallersDatabase.GetSharedPlayoutLog(params.StationId, params.SilentMode) ' always use the shared log
            Dim ClockItems As New LogItemsList 'target clock items

            ' keep track of approx current log item time
            Dim ThisTotalTime As TimeSpan = TimeSpan.Zero
            Dim settings As ClockSettings = params.Clock.Settings

            ' Read Active Rules
            Dim stationRules As StationRules = Await GetActiveStationRulesAsync(params.Clock)
            ' If there are no active station rules, the station default rules are used.
            If stationRules Is Nothing Then stationRules = _DefaultStationRules

            ' These flags are set on the clock's own rule objects, and nothing in this method sets
            ' them back.
            If params.ForceAllRulesToBeBreakable Then
               ' when Force All Rules to be Breakable is specified on Choose Items, we change the rules so they are all breakable until choose has completed
               ' What this does effectively is mimic the Instant Track action, which lets you do stuff like add songs out of H/M/Run/Sep etc. 
               ' for example adding a song just above a link
               ' Good for times when no Clocks are active for a whole hour
               ' Annoying at other times! So only use in particular scenarios

               For Each rule In params.Clock.SongCategoryRules.Values
                  For Each r In rule.Rules
                     r.IsBreakable = True
                  Next
               Next

               For Each rule In params.Clock.LinkCategoryRules.Values
                  For Each r In rule.Rules
                     r.IsBreakable = True
                  Next
               Next

            End If

            ' *******************************************
            ' CHOOSE ITEMS STARTS HERE. ALMOST EVERY LINE BELOW IS A CHOOSE ITEMS LINE
            ' *******************************************

            ' *********** (DOESN'T DO ANY READING OR ADDING - DEALS WITH HOUR START ITEM ************

            If params.ExpectedUse = ChooseItemsParams.ExpectedUseEnum.InstantTrack Then ' for use with rebuilding an individual hour in the desktop LogUtil (ie: when user clicks rebuild after right clicking hour)

               Dim li As New ILog.HourStartItem
               With li
                  If String.IsNullOrWhiteSpace(params.Clock.ClockName) Then
                     .ShowName = DatabaseResources.ScheduledHourText
                  Else
                     .ShowName = params.Clock.ClockName
                     .ShowReference = params.Clock.ClockReference.ToInvariantString()
                     .ShowTitle = params.Clock.ShowTitle
                     .ShowPresenters = params.Clock.ShowPresenters
                  End If
                  .HourMode = CType(params.Clock.HourMode, DbCoreShared.QaeModeEnum)
                  .HourFlags = .HourFlags Or LogItemFlagsEnum.HourInstantTrack Or LogItemFlagsEnum.HourScheduled
                  ' This truncates to the start of the hour. For example, 14:37 becomes 14:00.
                  .HourStartDateTimeUtc = params.DestinationDateTimeUtc.Date + TimeSpan.FromHours(params.DestinationDateTimeUtc.Hour)
               End With

               ClockItems.Add(li.GetAsLogItem(Of LogItem)())

            End If

            ' *********** DO ANY READING FROM DATABASE AND / OR ADDING OF REPEATING ITEMS AND OTHER PRE/POST STUFF FROM THE CLOCK  ************

            If params.ReadItemsProgress IsNot Nothing Then
               params.ReadItemsProgress.Progress = 0
               params.ReadItemsProgress.Success = ProgressItem.SuccessEnum.WorkingButNotParted
               params.ReadItemsProgress.Caption = DatabaseResources.ReadingBasicClockDetailsText
            End If

            If params.ChooseItemsProgress IsNot Nothing Then
               params.ChooseItemsProgress.Caption = DatabaseResources.ChoosingItemsText
               params.ChooseItemsProgress.Progress = 0
               params.ChooseItemsProgress.Success = ProgressItem.SuccessEnum.WorkingButNotParted
            End If

            Dim closestFinishMediaItem As LogItem = Nothing

            ' READ THINGS THAT DON'T NEED TO BE PROCESSED LATER
            Select Case params.Clock.ClockType
               Case ClockInfo.ClockTypeEnum.SimpleClock 'For Simple Clocks only - Advanced Clocks add their items via the repeating items loop
                  ' If this is a BigClock or "Big Hour Sting" then the coding below will put it at the START of the hour before the time cues
                  ' Also if we are using these coding then we do not have to worry about distributing link splits as we always fill only the first link

                  ___BRDebug.Append(String.Format("StationID: {0}, AttributesStationID: {1}, using SimpleClock '{2}'", params.StationId, params.AttributesStationId, params.Clock.ClockName), DebugMode.Detail, DebugIndent.None)

                  If settings.UseStartWithMediaId And settings.StartWithMediaId > 0 Then

                     Dim closestFirstWith As MediaItem = GetOrReadMediaItemFromCache(settings.StartWithMediaId, params.AttributesStationId, params.SilentMode)
                     Dim closestFirstMediaItem As LogItem = localDeleteLog.GetNewLogItemFromMediaItem(closestFirstWith)
                     If closestFirstMediaItem IsNot Nothing Then
                        ClockItems.Add(closestFirstMediaItem)
                        ' ThisTotalTime is passed to ChooseSimpleClockItemsAsync as time already
                        ' taken up in the hour.
                        ThisTotalTime += closestFirstMediaItem.EffectiveMainLength ' add the hour start item bit - we assume instanttime is the start. it won't be hugely out, anyway
                     End If
                  End If

                  ' ADD THE TOP OF HOUR AUTOHOOK TO THE LOG
                  If settings.UseStartAutoHook Then
                     Dim params4 As AutoHookParams = CloneObject.CloneEx(Of AutoHookParams)(settings.StartAutoHook)
                     Dim ah As New LogItem
                     With ah
                        .ItemType = MyriadItemTypes.AutoHook
                        .InformationString(1) = JsonConvert.SerializeObject(params4) ' Always store AutohookParams into the InformationString(1), as a JSON String.
                        .ItemStatus = LogItemStatusEnum.Good
                        ' The chain type of new items follows the station's log editing setting.
                        .ChainType = CType(IIf(localDeleteLog.StationSettings.LogEditing.NewItemsStopAtEnd, LogItemChainTypeEnum.Stop, LogItemChainTypeEnum.Auto), LogItemChainTypeEnum)
                     End With
                     ClockItems.Add(ah)
                  End If

                  If settings.UseFinishWithMediaId And settings.FinishWithMediaId > 0 Then

                     Dim ClosestFinishWith As MediaItem = GetOrReadMediaItemFromCache(settings.FinishWithMediaId, params.AttributesStationId, params.SilentMode)
                     ' The finish item is held back and only appended after choosing, so it comes
                     ' last. Its length is counted in ThisTotalTime now.
                     closestFinishMediaItem = localDeleteLog.GetNewLogItemFromMediaItem(ClosestFinishWith)

                     If closestFinishMediaItem IsNot Nothing Then
                        ' we will add this later. can't add this now, as it needs to go at the end
                        ' add to the total time that we might need for adding total length to total time. 
                        ' the total time isn't 100% accurate however, we don't know what split we are in - close enough
                        ThisTotalTime += closestFinishMediaItem.EffectiveMainLength
                     End If
                  End If
                  If params.ReadItemsProgress IsNot Nothing Then params.ReadItemsProgress.Progress = 10

               Case Else ' AdvancedClock

                  ' Advanced clock is now coded to use the same Choose Items as a variable speed clock
                  ' the autohook at the end of the hour will be at the END of the end of the fixed speed clock bit, 
                  ' as advanced clock will be manually reset earlier than variable speed clock options if the variable clock bit runs long 
                  ' (whereas the simple clock can only be reasonably used for clocks that have both the fixed and variable speed bit as being liners).

                  ___BRDebug.Append(String.Format("StationID: {0}, AttributesStationID: {1}, using Advanced '{2}'", params.StationId, params.AttributesStationId, params.Clock.ClockName), DebugMode.Detail, DebugIndent.None)

                  ' *********** ADD REPEATING ITEMS IN THE STANDARD LOOP ************

                  For Each item As LogItem In params.Clock.ClockItems

                     Dim newitemcopy As LogItem = item.DeepCopy

                     Select Case newitemcopy.ItemType

                        Case MyriadItemTypes.Splits

                           ' Split groups are read lazily on the first splits item and reused for
                           ' the rest. If the read returns Nothing, it is tried again on the next
                           ' splits item.
                           If routineLoopEntries Is Nothing Then
                              routineLoopEntries = Await CallersDatabase.ReadSplitGroupsAsync(params.AttributesStationId, True)
                           End If

                           If routineLoopEntries IsNot Nothing Then

                              ' Groups are matched on the group id the item holds, and the first
                              ' match wins. An unmatched item keeps its clock title, chain type
                              ' and length.
                              Dim lid As SplitGroup = routineLoopEntries.FirstOrDefault(AddressOf newitemcopy.LogItemMatchesSplitGroupPredicate) ' read from any of the shared lists - only centrally held splits are saved in the utility
                              If lid IsNot Nothing Then
                                 newitemcopy.ItemTitle = lid.GroupTitle
                                 If lid.IsSweeper Then
                                    newitemcopy.ChainType = LogItemChainTypeEnum.Sweep
                                 End If
                                 ' A negative effective length is clamped to zero.
                                 newitemcopy.ActualLength = Max(lid.EffectiveLength, TimeSpan.Zero)
                              End If
                           End If
                     End Select

                     ClockItems.Add(newitemcopy)

                  Next

            End Select

            ' *********** ADDS / IDENTIFIES CATEGORIES WHICH CAN BE USED TO CHOOSE ITEMS IN CLOCKS ************

            ' Add the datetimeutctoseparatefrom if not set up - used for choosing items that have been on too recently
            If params.DateTimeUtcToSeparateFrom.Equals(Date.MinValue) Then params.DateTimeUtcToSeparateFrom = Date.UtcNow

            ' set Destination starttime
            If params.DestinationDateTimeUtc.Equals(Date.MinValue) Then params.DestinationDateTimeUtc = params.DateTimeUtcToSeparateFrom 'use current time

            ' assign cache date to the new CCP Params class - needed for choosing items
            Dim ccp As New ChooseClockItemsParams(params, ClockItems, localDeleteLog, If(schedulePlusMode, IsSchedulePlusEnabled)) With {.ScheduleCopyOnly = scheduleCopyOnly}

            ' find the media with the oldest "last used date" in each attribute
            Dim srquery As String = GETCATEGORY_BY_MOSTRESTED_FIELDSQL

            ' we use an XML PATH to create one row that has all the attributes
            ' inner query requires only attributes of the attributes station
            srquery = srquery & _
                      ",(SELECT MediaAttributes.StationId AS s, MediaAttributes.AttributeType AS t, MediaAttributes.AttributeIndex AS i,
MediaAttributes.AttributeNumber AS n, MediaAttributes.AttributeLevel AS l, MediaAttributes.ThrowDepth AS d, MediaAttributes.ThrowCount AS c, MediaAttributes.InPacket as p
FROM MediaAttributes 
WHERE MediaAttributes.MediaId=Media.MediaId AND MediaAttributes.StationId=@AttributesStationID
ORDER BY MediaAttributes.AttributeType,MediaAttributes.AttributeIndex
FOR XML PATH('a'),ROOT ('attrs')) as PerStationAttrs "

            srquery = srquery & GETCATEGORY_BY_MOSTRESTED_FROMSQL

            ' If the hour of the destination weekday is set in the item's hours mask then don't use the item
            Dim expectedHourStartTime As Date = params.DestinationDateTimeUtc.ToLocalTime
            Dim HourStartTimeWeekday As Integer = Weekday(expectedHourStartTime, FirstDayOfWeek.Monday)
            ' This is a bitmask of the local destination hour, for example 14:00 gives 2^14 =
            ' 16384. Weekday with Monday first gives 1 to 7, which picks the column
            ' NumericIntValue1 to 7. An item is excluded when that bit is set in its column, and a
            ' NULL column means no hour restriction.
            Dim HourStartTimeHour As Integer = CInt(Math.Pow(2, expectedHourStartTime.Hour))

            ' Both values are integers computed just above, so they are built into the SQL text
            ' rather than passed as parameters.
            srquery = srquery & $" AND ((MediaScheduling.NumericIntValue{HourStartTimeWeekday.ToInvariantString()} & {HourStartTimeHour} =0) OR (MediaScheduling.NumericIntValue{HourStartTimeWeekday.ToInvariantString()} IS NULL)) "

            srquery = srquery & GETCATEGORY_BY_MOSTRESTED_ORDERBY_SQL

            ' Process localised song meaning, anon links and continuous link destinations
            srquery = localDeleteLog.ProcessSqlString(srquery)

            Dim commandclockitems As New SqlClient.SqlCommand(srquery, cn)

            ' Add db params
            commandclockitems.Parameters.Add("@comparisonDate", SqlDbType.DateTime2).Value = params.DateTimeUtcToSeparateFrom 'last played only hours before this time
            commandclockitems.Parameters.Add("@startDateTime", SqlDbType.DateTime2).Value = params.DestinationDateTimeUtc ' destination time hour start only
            ' If MinimumDuration is zero, the end time equals the start time.
            commandclockitems.Parameters.Add("@endDateTime", SqlDbType.DateTime2).Value = params.DestinationDateTimeUtc.Add(settings.MinimumDuration) ' end time is start time + min duration of clock
            commandclockitems.Parameters.Add("@AttributesStationId", SqlDbType.Int).Value = params.AttributesStationId
            commandclockitems.Parameters.Add("@stationId", SqlDbType.Int).Value = params.StationId
            commandclockitems.Parameters.Add("@SchedulingHourRestrictions", SqlDbType.Int).Value = 1 ' true
            commandclockitems.Parameters.Add("@itemType", SqlDbType.Int).Value = CInt(MyriadItemTypes.Songs)
            commandclockitems.Parameters.Add("@attributeType", SqlDbType.Int).Value = 1 ' use mainattributes
            commandclockitems.Parameters.Add("@attributeNumber", SqlDbType.Int).Value = 1 ' use main attributes 1

            ' In all clocks where it was a songtype item or a link, we will list them all out here, but will only process or choose from non-zero weighted items.
            ' we don't delete the categories from the clock as its likely that packets will be edited from time to time and it would be a shame to have to edit the clocks again for no good reason. 

            Dim secondsDifferenceBetweenSongs As Integer = CInt(settings.MinimumDuration.TotalSeconds) ' take the min duration of the clock (or 1 hour if its not set)
            ' A minimum duration of zero or less falls back to one hour. This value sets the total
            ' number of slots shared out between categories.
            If secondsDifferenceBetweenSongs <= 0 Then secondsDifferenceBetweenSongs = 3600
            Dim rnd1 As New Random

            ' CategoryItemType Loop Starts  ************************************************
            ' ########################################################################################################################
            For Each CategoryItemType As MediaItemTypes In If(settings.UseAutoAddLinkInterval Or params.Clock.ClockType = ClockInfo.ClockTypeEnum.AdvancedClock,
                                                   {MediaItemTypes.Songs, MediaItemTypes.Links}, {MediaItemTypes.Songs})

               ' THIS GETS EVERY SONG FOR EVERY CATEGORY AND PUTS THEM IN A LIST THAT IS ACCESSIBLE IF REQUIRED FOR EVERY CLOCK.
               ' LEADS TO MORE DB READS, BUT REDUCES CODING COMPLEXITY
               ' Also Adds Song and Link Slots

               If params.ReadItemsProgress IsNot Nothing Then
                  params.ReadItemsProgress.Caption = $"Reading {CategoryItemType.EnumName}s"
                  ' Progress rises by 40 for each item type read. A simple clock starts at 10, so
                  ' it reaches 50 or 90. An advanced clock starts at 0, so it reaches 40 or 80. It
                  ' is set to 100 once reading is done.
                  params.ReadItemsProgress.Progress = params.ReadItemsProgress.Progress + 40
               End If

               ' if we are reading items for an advanced clock then get a list of the enabled attributes for adding songs to (we only want songs that are enabled for this)
               Dim enabledAttributesInAdvancedItems As List(Of Integer) = Nothing

               If params.Clock.ClockType = ClockInfo.ClockTypeEnum.AdvancedClock Then
                  ' For advanced clocks, only the song categories of the clock's song slots
                  ' (dynamic song items, Information(2) holding the category) are read. A slot
                  ' that picks its own category (a negative value) needs them all. This filter
                  ' does not apply to links.
                  enabledAttributesInAdvancedItems = (From i As LogItem In params.Clock.ClockItems Where i.ItemType = MyriadItemTypes.Song AndAlso IsInRange(i.MediaId, -1, 0) Select Convert.ToInt32(i.Information(2))).Distinct.ToList
                  If enabledAttributesInAdvancedItems.Any(Function(c) c < 0) Then enabledAttributesInAdvancedItems = Nothing
               End If

               ' Advanced Clocks read the songs and links in one big read
               ' basically it means that LINKS as well as SONGS are put in relevant slots in the clock when used in an ADVANCED CLOCK

               Dim combinedSongAttributesCriteria As List(Of KeyValuePair(Of Integer, PerAttributeCriteria)) = stationRules.Settings.GetAttributeTypeCriteria(CType(CategoryItemType, MyriadItemTypes), AttributeTypeInfo.AttributesTypeEnum.Main).
                                                                                                                   Where(Function(c) If(params.Clock.ClockType <> ClockInfo.ClockTypeEnum.AdvancedClock, True,
                                                                                                                   If(CategoryItemType <> MediaItemTypes.Songs OrElse enabledAttributesInAdvancedItems Is Nothing, True, enabledAttributesInAdvancedItems.Contains(c.Key)))).ToList

               ' if there happen to be no items enabled for a category then remove them all in this read loop
               combinedSongAttributesCriteria.RemoveAll(Function(c) c.Value.Weighting <= 0)

               ' if no categories are left then don't waste time looking for items
               If combinedSongAttributesCriteria.Count <= 0 Then Continue For

               Dim TotalWeightings As Integer = combinedSongAttributesCriteria.Select(Function(c) c.Value.Weighting).Sum

               ' CATEGORY FOR LOOP START **********************************************
               ' **************************************************************************

               For Each perAttributeIndex As KeyValuePair(Of Integer, PerAttributeCriteria) In combinedSongAttributesCriteria ' each cat number (and its weight)

                  ' Cancellation is only checked between categories. A read that is already
                  ' running finishes first.
                  If ct.IsCancellationRequested Then
                     ___BRDebug.ExitMethod2(DebugMode.Method, "Cancelled during basic category item read", "ChooseItemsBasicAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\Scheduling\Scheduler.vb", 1768)
                     Return Nothing
                  End If

                  Dim linkitemstoallow As New List(Of CategoryItem)

                  Try

                     ' if we are using a Virtual Category Item then read that category's items from the virtual category source
                     If perAttributeIndex.Key = -101 Then

                        Dim itemstoallow As List(Of CategoryItem) = Await GetVirtualCategoryItemsAsync(stationRules, params.DestinationDateTimeUtc)
                        If itemstoallow IsNot Nothing Then
                           linkitemstoallow = itemstoallow
                        End If

                     Else
                        ' The same command is reused for every category and item type. Only these
                        ' two parameters change, and every other parameter stays as it was set
                        ' before the loop.
                        commandclockitems.Parameters("@itemType").Value = CInt(CategoryItemType)
                        commandclockitems.Parameters("@attributeNumber").Value = perAttributeIndex.Key

                        Using rdrcatitems As SqlClient.SqlDataReader = Await DatabaseMethods.ExecuteReaderRetryAsync(commandclockitems, 5, 250)

                           While Await rdrcatitems.ReadAsync
                              Dim newitem As New CategoryItem
                              With newitem
                                 Try
                                    ' A missing SepMins value gives 0 minutes. If the conversion
                                    ' fails, Separation keeps its default value.
                                    .Separation = TimeSpan.FromMinutes((DatabaseMethods.SafeItem(Of Integer)(rdrcatitems, "SepMins", 0)))
                                 Catch ex As Exception
                                 End Try
                              End With
                              newitem.MediaInfo = New MediaItemInfo
                              ' Rows that FillMediaInfoFromRecordset rejects are skipped and never
                              ' added to the category.
                              If Not FillMediaInfoFromRecordset(newitem.MediaInfo, rdrcatitems, params.AttributesStationId, params.DestinationDateTimeUtc, False, rnd1, params.SilentMode) Then Continue While ' fill in the rest of the properties. This method doesn't need any db access
                              linkitemstoallow.Add(newitem)
                           End While

                        End Using

                     End If

                     ___BRDebug.Append(String.Format("Read {0} items for Category {1}", linkitemstoallow.Count, perAttributeIndex.Key), DebugMode.Detail, DebugIndent.None)

                     ' RANDOMIZE THE ITEMS FOR THIS CATEGORY
                     ' so that each item in a group with the same separation (to the nearest 15 minutes) are chosen randomly
                     If perAttributeIndex.Key <> -101 AndAlso linkitemstoallow.Count > 0 Then
                        ' Separation is rounded to whole minutes and then floored to a 15 minute
                        ' bucket. For example, 37 minutes goes into bucket 30, and 44.6 minutes
                        ' rounds to 45 and goes into bucket 45. Group By keeps the order in which
                        ' groups first appear, so the query's order between groups is kept and
                        ' only items within a group are shuffled.
                        Dim minutesGroups = (From i In linkitemstoallow
                                             Group By MinutesGroup = 15 * (CLng(i.Separation.TotalMinutes) \ 15) Into Group).ToList
                        Dim randomizedItems As New List(Of CategoryItem)
                        For Each g In minutesGroups
                           randomizedItems.AddRange(RandomizeList(g.Group.ToList))
                        Next
                        linkitemstoallow = randomizedItems

                        ___BRDebug.Append(String.Format("Sorted {0} items for Category {1}", linkitemstoallow.Count, perAttributeIndex.Key), DebugMode.Detail, DebugIndent.None)
                     End If

                     Select Case CategoryItemType
                        Case MediaItemTypes.Links
                           ' Dictionary.Add throws on a key that is already present. The Catch
                           ' below then reports it, and no slots are added for that category.
                           ccp.AllLinkItemsPerCategory.Add(perAttributeIndex.Key, linkitemstoallow)
                        Case MediaItemTypes.Songs
                           ccp.AllSongItemsPerCategory.Add(perAttributeIndex.Key, linkitemstoallow)
                     End Select

                     ' this loop controls the number of loops across the clock slots that happen for a particular category
                     If linkitemstoallow.Count > 0 AndAlso perAttributeIndex.Value.Weighting > 0 Then
                        ' Each category gets slots in proportion to its share of the weighting,
                        ' and always at least one. For example, with 3600 seconds and weightings 3
                        ' and 1, the categories get 2700 and 900 slots. TotalWeightings only
                        ' counts positive weightings, because the others were removed before the
                        ' sum.
                        For count As Integer = 0 To CInt(Max((secondsDifferenceBetweenSongs * (perAttributeIndex.Value.Weighting / TotalWeightings)), 1.0)) - 1
                           Select Case CategoryItemType
                              Case MediaItemTypes.Links
                                 ccp.LinkSlots.Add(CShort(perAttributeIndex.Key))
                              Case MediaItemTypes.Songs
                                 ccp.SongSlots.Add(CShort(perAttributeIndex.Key))
                           End Select
                        Next
                     End If

                  Catch ex As Exception
                     ReportError(String.Format(DatabaseResources.ReadingItemsInSongCategoryFromDatabaseText, perAttributeIndex.Key), ex, params.SilentMode)
                  End Try
               Next
               ' CATEGORY FOR LOOP END **********************************************
               ' **************************************************************************

            Next
            ' END CategoryItemType Loop ************************************************
            ' **************************************************************************

            If params.Clock.ClockType = ClockInfo.ClockTypeEnum.SimpleClock AndAlso ccp.SongSlots.Count = 0 Then
               If params.ReadItemsProgress IsNot Nothing Then params.ReadItemsProgress.Success = ProgressItem.SuccessEnum.DoneFailed
               If Not params.SilentMode Then Windows.MessageBox.Show(DatabaseResources.ScheduleAutofillProblemNoCategoriesWereSelectedToChooseFromOrCategoriesHadNoItemsValidForTimeRangeText, GetApplicationTitle, Windows.MessageBoxButton.OK, Windows.MessageBoxImage.Exclamation)
               ___BRDebug.ExitMethod2(DebugMode.Method, "no category weighting", "ChooseItemsBasicAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\Scheduling\Scheduler.vb", 1913)
               Return Nothing
            End If

            ' CLOCK BASED CODE ENDS FOR DEL & REP VIA TEXT
            ' OK NOW WE HAVE THE SONGS AND LINKS IN A LIST, READ FROM THE CATEGORIES
            ' PROCESS THE HOUR USING THE RULES IN THE CLOCK AND CHOOSE ITEMS FROM LIST IF APPROPRIATE

            If params.ReadItemsProgress IsNot Nothing Then
               params.ReadItemsProgress.Caption = DatabaseResources.ReadingItemsText
               params.ReadItemsProgress.Progress = 100
               params.ReadItemsProgress.Success = ProgressItem.SuccessEnum.DoneSuccessful
            End If

            ' This is recorded from the same running stopwatch before choosing starts, so the
            ' total time added later includes the read time.
            metrics.Add("readDatabaseInfoTimeTakenDuration", timetaken.ElapsedMilliseconds)

            If params.Clock.ClockType = ClockInfo.ClockTypeEnum.SimpleClock Then
               Await ChooseSimpleClockItemsAsync(ccp, ThisTotalTime, ct)
            Else
               Await ChooseAdvancedClockItemsAsync(ccp, ct)
            End If

            ' The finish item is added after the choose routines have added their items, so it
            ' ends the hour.
            If closestFinishMediaItem IsNot Nothing Then ClockItems.Add(closestFinishMediaItem)

            If params.ChooseItemsProgress IsNot Nothing Then
               params.ChooseItemsProgress.Caption = DatabaseResources.HourCompletedText
               params.ChooseItemsProgress.Progress = 100
               params.ChooseItemsProgress.Success = ProgressItem.SuccessEnum.DoneSuccessful
            End If

            timetaken.Stop() ' stop the clock (watch)

            ' METRIC TRACKING -------------------------------------------
            ' ADD THE TOTAL NUMBER OF ITEMS CHOSEN AT THE END
            metrics("numberSongs") = (From i In ClockItems Where i.ItemType = MyriadItemTypes.Songs).Count
            metrics("numberLinks") = (From i In ClockItems Where i.ItemType = MyriadItemTypes.Links).Count
            ' TOTAL TIME ADDED LAST OF ALL

            metrics.Add("totalTimeTakenDuration", timetaken.ElapsedMilliseconds)

            ' SEND METRICS AT END
            _MetricsWatcher.TrackEvent("chooseItems", properties, metrics)

            ___BRDebug.ExitMethod2(DebugMode.Method, "", "ChooseItemsBasicAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\Scheduling\Scheduler.vb", 1966)

            Return ClockItems

         End Using

      Catch ex As Exception
         ReportError(DatabaseResources.GettingConnectionToDatabaseToChooseClockItemsText, ex, params.SilentMode, False)
         ___BRDebug.ExitMethod2(DebugMode.Method, $"StationID: {params.StationId}", "ChooseItemsBasicAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\Scheduling\Scheduler.vb", 1973)
         Return Nothing
      End Try

   End Function

End Class
End Namespace
