' Keeps an in-memory cache, per station, of media item counts and average lengths grouped by item
' type and category, and answers scheduling lookups from it. Assigning a database reloads the
' cache for station 0. ReadStationsItemCounts first seeds entries from the station's Base
' attributes, then fills them from two queries on one connection: media grouped by schedulable
' flag, and deck contents. It then copies the result into the stored list. Every read and write of
' the cache locks the AllStationsItemCountPerCategory dictionary. The class also holds a static
' attribute-type list builder and constants for clock assignment sets and known clocks.
Imports System.ComponentModel
Imports System.Data.Common
Imports System.Data.SqlClient
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.My.Resources
Imports GaldeLio.MyriadMediaEngineCore6
Namespace Schedule
    Partial Public Class Storage
        Implements INotifyPropertyChanged
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
        ''' <summary>
        ''' Raises PropertyChanged with the given name, so callers pass NameOf of the property that
        ''' changed.
        ''' </summary>
        Protected Friend Sub NotifyPropertyChanged(propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub
        Public Sub New()

        End Sub
        ''' <summary>
        ''' Goes through the property setter, so constructing with a database loads station 0's
        ''' counts at once.
        ''' </summary>
        Public Sub New(database As MyriadDatabase)
            Me.MyriadDatabase = database
        End Sub
        Public Property MyriadDatabase As MyriadDatabase
            Get
                Return Me._MyriadDatabase
            End Get
            Set(value As MyriadDatabase)
                ' Reloads only on the first assignment or when Equals reports a different
                ' database. Reassigning the same instance does nothing. Assigning Nothing over a
                ' set database still runs the reload, which then clears station 0's list and
                ' returns False.
                If (Me._MyriadDatabase Is Nothing) OrElse (Me._MyriadDatabase.Equals(value) = False) Then
                    Me._MyriadDatabase = value
                    ' The reload is silent and covers only station 0; other stations are filled by
                    ' calling ReadStationsItemCounts directly.
                    ReadStationsItemCounts(0, True)
                    NotifyPropertyChanged(NameOf(MyriadDatabase))
                End If
            End Set
        End Property
        Private _MyriadDatabase As MyriadDatabase
        ''' <summary>
        ''' Keyed by station id. Once a station's list is added it is never replaced, only cleared
        ''' and refilled, so a reference taken from the dictionary stays the live list. All getters
        ''' lock on this dictionary.
        ''' </summary>
        Public ReadOnly AllStationsItemCountPerCategory As New Dictionary(Of Integer, List(Of ItemCountStructure))
        ''' <summary>
        ''' Returns GetAllItemsCount of the first entry matching type and category. Returns 0 when
        ''' the station is not cached or no entry matches, because FirstOrDefault on Integer yields
        ''' 0.
        ''' </summary>
        Public Function GetItemCountInCategory(stationId As Integer, itemType As MediaItemTypes, categoryNumber As Integer) As Integer
            SyncLock AllStationsItemCountPerCategory
                Dim stationList As List(Of ItemCountStructure) = Nothing
                If AllStationsItemCountPerCategory.TryGetValue(stationId, stationList) Then
                    Return stationList.Where(Function(c) c.ItemType = itemType AndAlso c.ItemCategory = categoryNumber).Select(Function(c) c.GetAllItemsCount).FirstOrDefault
                End If
            End SyncLock
            Return 0
        End Function
        ''' <summary>
        ''' Returns a new filtered list, so callers may change it without touching the cache. It is
        ''' Nothing for an uncached station and empty when the station has no entries of that type.
        ''' </summary>
        Public Function GetAllCategoryInfoForItemType(stationId As Integer, itemType As MediaItemTypes) As List(Of ItemCountStructure)
            SyncLock AllStationsItemCountPerCategory
                Dim stationList As List(Of ItemCountStructure) = Nothing
                If AllStationsItemCountPerCategory.TryGetValue(stationId, stationList) Then
                    Return stationList.Where(Function(c) c.ItemType = itemType).ToList
                End If
            End SyncLock
            Return Nothing
        End Function
        ''' <summary>
        ''' Gives the whole cached entry for one type and category, including AttributeInfo. It
        ''' falls back to Nothing when the station is not cached or nothing matches.
        ''' </summary>
        Public Function GetItemCountInfoForCategory(stationId As Integer, itemType As MediaItemTypes, categoryNumber As Integer) As ItemCountStructure
            SyncLock AllStationsItemCountPerCategory
                Dim stationList As List(Of ItemCountStructure) = Nothing
                If AllStationsItemCountPerCategory.TryGetValue(stationId, stationList) Then
                    Return stationList.Where(Function(c) c.ItemType = itemType AndAlso c.ItemCategory = categoryNumber).Select(Function(c) c).FirstOrDefault
                End If
            End SyncLock
            Return Nothing
        End Function
        ''' <summary>
        ''' With preferDeckCountIfAvailable, a non-zero deck count wins; otherwise the schedulable
        ''' count is used. For example, deck 0 and schedulable 12 gives 12, while deck 5 gives 5. An
        ''' uncached station returns Nothing, which is 0 for Integer.
        ''' </summary>
        Public Function GetSchedulableItemCountInCategory(stationId As Integer, itemType As MediaItemTypes, categoryNumber As Integer, preferDeckCountIfAvailable As Boolean) As Integer
            SyncLock AllStationsItemCountPerCategory
                Dim stationList As List(Of ItemCountStructure) = Nothing
                If AllStationsItemCountPerCategory.TryGetValue(stationId, stationList) Then
                    If preferDeckCountIfAvailable Then
                        Dim count = stationList.Where(Function(c) c.ItemType = itemType AndAlso c.ItemCategory = categoryNumber).Select(Function(c) c.DeckItemCount).FirstOrDefault
                        ' An Integer in an If is True when non-zero, so a missing entry or an
                        ' empty deck falls through to the schedulable count.
                        If count Then Return count
                    End If
                    Return stationList.Where(Function(c) c.ItemType = itemType AndAlso c.ItemCategory = categoryNumber).Select(Function(c) c.SchedulableItemCount).FirstOrDefault
                End If
            End SyncLock
            Return Nothing
        End Function
        ''' <summary>
        ''' Averages cover schedulable items only. An uncached station or missing entry yields
        ''' TimeSpan.Zero.
        ''' </summary>
        Public Function GetSchedulableAverageLengthInCategory(stationId As Integer, itemType As MediaItemTypes, categoryNumber As Integer) As TimeSpan
            SyncLock AllStationsItemCountPerCategory
                Dim stationList As List(Of ItemCountStructure) = Nothing
                If AllStationsItemCountPerCategory.TryGetValue(stationId, stationList) Then
                    Return stationList.Where(Function(c) c.ItemType = itemType AndAlso c.ItemCategory = categoryNumber).Select(Function(c) c.SchedulableAverageLength).FirstOrDefault
                End If
            End SyncLock
            Return Nothing
        End Function
        ''' <summary>
        ''' The station's stored list is emptied before any database work, so getters see no data
        ''' for that station until the read finishes. Results are built in a separate list and
        ''' copied in at the end. Returns False when there is no database or the connection or
        ''' attribute read fails, and leaves the list empty in that case.
        ''' </summary>
        Public Function ReadStationsItemCounts(stationId As Integer, silentMode As Boolean) As Boolean
            Dim sourceList As New List(Of ItemCountStructure)
            Dim storedList As List(Of ItemCountStructure)
            ' The lock is held only while touching the dictionary, not during the queries, so
            ' lookups for other stations keep working meanwhile.
            SyncLock AllStationsItemCountPerCategory
                If AllStationsItemCountPerCategory.ContainsKey(stationId) Then
                    AllStationsItemCountPerCategory(stationId).Clear()
                Else
                    AllStationsItemCountPerCategory.Add(stationId, New List(Of ItemCountStructure))
                End If
                storedList = AllStationsItemCountPerCategory(stationId)
            End SyncLock
            If _MyriadDatabase Is Nothing Then Return False
            ' Both queries and the attribute read use this attributes id, while the cache key
            ' stays the stationId argument.
            Dim stationAttributesId = _MyriadDatabase.GetStationAttributesId(stationId)
            Try
                Using conn = _MyriadDatabase.GetNewDbConnection(False)
                    Dim stationAttributesList = _MyriadDatabase.ReadStationAttributes(stationAttributesId, CType(-1, MediaItemTypes), AttributeTypeInfo.AttributesTypeEnum.Base, silentMode)
                    ' Every Base attribute becomes an entry, even with no media, so categories
                    ' with zero items still appear. Entries are seeded sorted by item type,
                    ' attribute type and number.
                    For Each stationAttribute In stationAttributesList.OrderBy(Function(i) i.ItemType).ThenBy(Function(i) i.AttributeType).ThenBy(Function(i) i.AttributeNumber)
                        sourceList.Add(New ItemCountStructure With {.ItemType = stationAttribute.ItemType, .ItemCategory = stationAttribute.AttributeNumber, .AttributeInfo = stationAttribute})
                    Next
                    Try
                        Dim sqlGetFillers As String = "SELECT Media.ItemType, MediaAttributes.AttributeNumber, 
COUNT(Media.MediaId) AS Count,
AVG( IIF(Media.MediaStart is null, Media.ExtroStart,Media.extrostart-Media.MediaStart)) as AverageLength
,IIF(MediaScheduling.NumericValue=1,1,0) as NotSchedulable

FROM Media 
    LEFT OUTER JOIN MediaAttributes ON Media.MediaId = MediaAttributes.MediaId AND ((MediaAttributes.StationId=@StationId))
	LEFT OUTER JOIN MediaScheduling ON Media.MediaId = MediaScheduling.MediaId AND ((MediaScheduling.StationId=@StationId) AND (MediaScheduling.SchedulingItemType = 1))
GROUP BY Media.ItemType, MediaAttributes.AttributeType, MediaAttributes.AttributeNumber,IIF(MediaScheduling.NumericValue=1,1,0)
HAVING        (MediaAttributes.AttributeType = 1)
order by ItemType,AttributeNumber"

                        ' The parameter is bound to the attributes id, matching the StationId
                        ' columns of MediaAttributes and MediaScheduling.
                        Using cmd As New SqlClient.SqlCommand(sqlGetFillers, conn)
                            cmd.Parameters.AddWithValue("@StationId", stationAttributesId)
                            Using reader = Common6.DatabaseMethods.ExecuteReaderRetry(cmd, 5, 250)
                                While reader.Read
                                    Dim itemType = Common6.DatabaseMethods.SafeItem(Of MediaItemTypes)(reader, "ItemType", CType(-1, MediaItemTypes))
                                    Dim itemCategory = Common6.DatabaseMethods.SafeItem(Of Integer)(reader, "AttributeNumber", 0)
                                    ' Media with no matching attribute row come back with a null
                                    ' AttributeNumber, which SafeItem maps to 0; those rows and
                                    ' category 0 are skipped.
                                    If itemCategory > 0 Then
                                        Select Case itemType
                                            ' Only these four item types receive counts. Rows for
                                            ' other types are ignored, though their seeded entries
                                            ' remain with zero counts.
                                            Case MediaItemTypes.FillerContent, MediaItemTypes.VideoFillerContent, MediaItemTypes.VideoInContent, MediaItemTypes.EventContent
                                                Dim listIndex = sourceList.FindIndex(Function(i) i.ItemType = itemType AndAlso i.ItemCategory = itemCategory)
                                                ' A category found in the data but not among the
                                                ' Base attributes still gets an entry; its
                                                ' AttributeInfo is whatever FirstOrDefault finds,
                                                ' possibly Nothing.
                                                If listIndex < 0 Then
                                                    Dim tagAttribute = stationAttributesList.FirstOrDefault(Function(i) i.AttributeType = AttributeTypeInfo.AttributesTypeEnum.Base AndAlso i.ItemType = itemType AndAlso i.AttributeNumber = itemCategory)
                                                    sourceList.Add(New ItemCountStructure With {.ItemType = itemType, .ItemCategory = itemCategory, .AttributeInfo = tagAttribute})
                                                    listIndex = sourceList.Count - 1
                                                End If
                                                Dim fillerItem = sourceList(listIndex)

                                                Dim itemCount = Common6.DatabaseMethods.SafeItem(Of Integer)(reader, "Count", 0)
                                                Dim averageLength = TimeSpan.FromSeconds(Common6.DatabaseMethods.SafeItem(Of Double)(reader, "AverageLength", 0))
                                                Dim notSchedulable = Common6.DatabaseMethods.SafeItem(Of Integer)(reader, "NotSchedulable", 0)
                                                ' A value of 1 counts as True. For example, category
                                                ' 3 with 10 flagged items and 40 others ends with
                                                ' NonSchedulableItemCount 10 and
                                                ' SchedulableItemCount 40, each with its own
                                                ' average.
                                                If notSchedulable Then
                                                    fillerItem.NonSchedulableAverageLength = averageLength
                                                    fillerItem.NonSchedulableItemCount = itemCount
                                                Else
                                                    fillerItem.SchedulableAverageLength = averageLength
                                                    fillerItem.SchedulableItemCount = itemCount
                                                End If
                                        End Select
                                    End If
                                End While
                            End Using
                        End Using

                        ' Counts MediaDeck rows per item type and category for the station; these
                        ' feed DeckItemCount, which GetSchedulableItemCountInCategory can prefer.
                        Dim sqlGetFillersInDeck As String = "
SELECT MediaDeck.ItemType, MediaDeck.CategoryNumber, COUNT(MediaDeck.MediaId) AS Count
FROM MediaDeck
GROUP BY StationId,ItemType, CategoryNumber
HAVING (StationId=@StationId)

ORDER BY ItemType,CategoryNumber"

                        Using cmd As New SqlClient.SqlCommand(sqlGetFillersInDeck, conn)
                            cmd.Parameters.AddWithValue("@StationId", stationAttributesId)
                            Using reader = Common6.DatabaseMethods.ExecuteReaderRetry(cmd, 5, 250)
                                While reader.Read
                                    Dim itemType = Common6.DatabaseMethods.SafeItem(Of MediaItemTypes)(reader, "ItemType", CType(-1, MediaItemTypes))
                                    Dim categoryNumber = Common6.DatabaseMethods.SafeItem(Of Integer)(reader, "CategoryNumber", 0)
                                    If categoryNumber > 0 Then
                                        Select Case itemType
                                            ' Uses the same type filter and entry-creation rule as
                                            ' the first query, so one type and category always
                                            ' maps to a single entry.
                                            Case MediaItemTypes.FillerContent, MediaItemTypes.VideoFillerContent, MediaItemTypes.VideoInContent, MediaItemTypes.EventContent
                                                Dim listIndex = sourceList.FindIndex(Function(i) i.ItemType = itemType AndAlso i.ItemCategory = categoryNumber)
                                                If listIndex < 0 Then
                                                    Dim tagAttribute = stationAttributesList.FirstOrDefault(Function(i) i.AttributeType = AttributeTypeInfo.AttributesTypeEnum.Base AndAlso i.ItemType = itemType AndAlso i.AttributeNumber = categoryNumber)
                                                    sourceList.Add(New ItemCountStructure With {.ItemType = itemType, .ItemCategory = categoryNumber, .AttributeInfo = tagAttribute})
                                                    listIndex = sourceList.Count - 1
                                                End If
                                                Dim itemCount = Common6.DatabaseMethods.SafeItem(Of Integer)(reader, "Count", 0)

                                                ' Assigned, not added, so the latest row for a type
                                                ' and category sets the value.
                                                sourceList(listIndex).DeckItemCount = itemCount
                                        End Select
                                    End If
                                End While
                            End Using
                        End Using

                    Catch ex As Exception
                        ' A failure in either query is reported but not rethrown. Whatever
                        ' sourceList holds by then, at least the seeded attributes, is still
                        ' stored, and the method returns True.
                        ReportError(DatabaseResources.ReadingBasicDatabaseMediaitemCountsText, ex, silentMode, False)
                    End Try
                End Using
                SyncLock AllStationsItemCountPerCategory
                    ' Clearing and refilling the existing list, instead of storing sourceList,
                    ' keeps the dictionary's list instance unchanged.
                    storedList.Clear()
                    storedList.AddRange(sourceList)
                End SyncLock
                Return True
            Catch ex As Exception
                ' Reached when the connection, the attributes id lookup or the attribute read
                ' fails; the stored list stays empty.
                ReportError(DatabaseResources.OpeningConnectionToDatabaseToReadsStationAttributesText, ex, silentMode, False)
                Return False
            End Try
        End Function

        Public Const DECK_ITEM_SPACING As Integer = 30

        ''' <summary>
        ''' Order is fixed: Base first, then Genre, Language and DaysOfWeek when
        ''' schedulePlusEnabled, then the five characteristic types, then Tag last. For example,
        ''' (False, False, True) gives {Base, Tag}.
        ''' </summary>
        Public Shared Function GetAvailableAttributeTypes(schedulePlusEnabled As Boolean, includeCharacteristics As Boolean, includeTags As Boolean) As List(Of AttributeTypeInfo.AttributesTypeEnum)
            Dim AvailableAttributeTypes As List(Of AttributeTypeInfo.AttributesTypeEnum) = (From item As AttributeTypeInfo.AttributesTypeEnum In If(schedulePlusEnabled, {AttributeTypeInfo.AttributesTypeEnum.Base, AttributeTypeInfo.AttributesTypeEnum.Genre, AttributeTypeInfo.AttributesTypeEnum.Language, AttributeTypeInfo.AttributesTypeEnum.DaysOfWeek}, {AttributeTypeInfo.AttributesTypeEnum.Base})).ToList
            If includeCharacteristics Then
                AvailableAttributeTypes.Add(AttributeTypeInfo.AttributesTypeEnum.ExplicitLanguage)
                AvailableAttributeTypes.Add(AttributeTypeInfo.AttributesTypeEnum.MiscCharacteristic)
                AvailableAttributeTypes.Add(AttributeTypeInfo.AttributesTypeEnum.DjCompatibility)
                AvailableAttributeTypes.Add(AttributeTypeInfo.AttributesTypeEnum.Sentiment)
                AvailableAttributeTypes.Add(AttributeTypeInfo.AttributesTypeEnum.Mood)
            End If
            If includeTags Then AvailableAttributeTypes.Add(AttributeTypeInfo.AttributesTypeEnum.Tag)
            Return AvailableAttributeTypes
        End Function
#Region "Clock Manager"
        Private Const WRITE_CLOCK_ASSIGNMENT_SQL As String = "
IF NOT EXISTS(SELECT TOP 1 1 FROM [ClockAssignmentSets] WHERE SetReference=@SetReference  )
   BEGIN 
     INSERT INTO [dbo].[ClockAssignmentSets]
           ([SetName],[StationId],[IsDefault],[Guid],[LastModifiedDateUtc],[StartDateUtc],[EndDateUtc],[ItemStatus])
     VALUES
           (@SetName, @StationId, @IsDefault, @Guid, @LastModifiedDateUtc, @StartDateUtc, @EndDateUtc, @ItemStatus)
     SELECT CAST(SCOPE_IDENTITY() AS int)
   END
ELSE
   BEGIN
        UPDATE [dbo].[ClockAssignmentSets]
            SET [SetName] = @SetName ,[StationId] = @StationId ,[IsDefault] = @IsDefault, [Guid] = @Guid, 
                            LastModifiedDateUtc=@LastModifiedDateUtc,
                            StartDateUtc=@StartDateUtc,EndDateUtc=@EndDateUtc,
                            ItemStatus=@ItemStatus
        WHERE SetReference=@SetReference 
      SELECT @SetReference
   END
"
        ''' <summary>
        ''' Read from DatabaseResources when the class is first used, so the names follow the
        ''' resource culture in effect then.
        ''' </summary>
        Public Shared ReadOnly BLANKHOUR_CLOCK_NAME As String = DatabaseResources.BlankHourText
        Public Shared ReadOnly GENERALHOUR_CLOCK_NAME As String = DatabaseResources.GeneralClockNameText
        Public Shared ReadOnly GENERALHOURADVANCED_CLOCK_NAME As String = DatabaseResources.GeneralAdvancedWithBracketsText
        Public Const BLANKHOUR_CLOCK_KNOWN_GUID_BASE As String = "F92272DD-414F-452A-994E-8E61A0B6"
        Public Const GENERALHOUR_CLOCK_KNOWN_GUID_BASE As String = "0FEA6374-4DFF-4DCB-9529-3D2761AC"
        Public Const GENERALHOURADVANCED_CLOCK_KNOWN_GUID_BASE As String = "D86457EC-FF97-4F7D-AB12-82337AEE"
        Public Const NEWSSEQUENCE_CLOCK_KNOWN_GUID_BASE As String = "34D8CAAD-7E67-4D85-9F70-46C83EB2"
        Public Const GENERALHOURADVANCED_WITHNEWS_CLOCK_KNOWN_GUID_BASE As String = "D86457EC-FF97-4F7D-AB12-82337AFF"
        Public Const DEFAULT_CLOCKASSIGNMENTSGRID_KNOWN_GUID_BASE As String = "2DD4E30E-E990-439B-8071-F218956D"
        Public Const DEFAULT_STATIONRULES_KNOWN_GUID_BASE As String = "59CB3B00-9E1B-45BA-AFC4-50F85B89"
#End Region
        Public Event ScheduleElementChanged As ScheduleElementChangedEventHandler

    End Class
End Namespace
