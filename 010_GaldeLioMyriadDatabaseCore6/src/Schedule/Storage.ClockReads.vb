' Reads clocks and their scheduling data from the SQL Server database and builds new clocks from
' cached station item counts. GetNewClock works only from station settings and the
' AllStationsItemCountPerCategory cache, and runs no query of its own. The single-value readers
' each open a fresh connection from _MyriadDatabase and run one parameterised query against
' Clocks. They report failures through ReportError and return Nothing or the type's default value.
' ReadClock loads the clock row and then its song and link rules over the same open connection.
' For advanced clocks it also reads the line rows through FillClockLineFromReader, recursing into
' nested clocks when expansion is requested.
#Region "Imports statements"
Option Strict On

Imports System.Text
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadMediaEngineCore6

Imports GaldeLio.MyriadCore6.Music
Imports GaldeLio.MyriadDatabaseCore6.JingleDrama
Imports System.Data.SqlClient
Imports Newtonsoft.Json
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.Schedule
Imports System.ComponentModel
Imports System.Linq.Expressions

#End Region

Namespace Schedule
  Partial Public Class Storage
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Returns a fresh new clock containing attribute weightings based on default itemcount
    ''' </summary>
    ''' <param name="stationId"></param>
    ''' <returns></returns>
    Public Function GetNewClock(stationId As Integer) As Clock
      Dim newClock = New Clock(stationId)
      Dim stationSettings = Me._MyriadDatabase.GetStationSettings(stationId, True)
      If stationSettings IsNot Nothing Then
        newClock.Settings.StartAutoHook = CloneObject.CloneEx(stationSettings.AutoHooks.Defaults)
      End If

      ' Item counts are keyed by the station's attributes id, not its station id, so every station
      ' that maps to the same attributes id reads the same list. With no cached entry the function
      ' returns Nothing instead of a clock, and callers must handle that.
      Dim stationAttributesId = Me._MyriadDatabase.GetStationAttributesId(stationId)

      Dim mdbItemsForAttributeId As List(Of ItemCountStructure) = Nothing
      If Me.AllStationsItemCountPerCategory.TryGetValue(stationAttributesId, mdbItemsForAttributeId) = False Then Return Nothing

      ' ToList builds a new list, so the virtual category entry appended below never enters the
      ' cached list held in AllStationsItemCountPerCategory.
      Dim structureForAttributeId As List(Of ItemCountStructure) = mdbItemsForAttributeId.ToList()

      ' Weightings are built only when at least one category reports items; otherwise the clock
      ' comes back with only what its constructor set up.
      If structureForAttributeId.Where(Function(t) t.GetAllItemsCount() > 0).Any() Then
        ' The null-conditional chain yields a nullable Boolean. Comparing Nothing with True gives
        ' Nothing, which If treats as false, so missing settings or scheduling settings leave
        ' virtual categories off.
        Dim enableVirtualCategories = stationSettings?.Scheduling?.EnableVirtualCategories
        If enableVirtualCategories = True Then
          ' This entry carries only AttributeInfo, so its category, type and counts are whatever
          ' ItemCountStructure holds by default.
          structureForAttributeId.Add(New ItemCountStructure With {
            .AttributeInfo = GetNewVirtualCategoryStationAttribute(stationId, MediaItemTypes.Song)
          })
        End If

        For Each mdb In structureForAttributeId
          ' Entries with category 0 or without attribute info cannot be matched to a weighting and
          ' are skipped.
          If mdb.ItemCategory = 0 OrElse mdb.AttributeInfo Is Nothing Then
            Continue For
          End If

          ' A weighting already on the clock for the same item type and category is reused.
          ' Otherwise a new one is created and seeded with the category's schedulable average
          ' length.
          Dim catWrgt As AttributeWeighting = newClock.Settings.CategoryWeightings.FirstOrDefault(Function(ws) ws.ItemType = mdb.ItemType AndAlso ws.ItemCategory = mdb.ItemCategory)
          If catWrgt Is Nothing Then
            catWrgt = New AttributeWeighting(mdb.ItemType, mdb.ItemCategory, mdb.SchedulableAverageLength)
          End If
          With catWrgt
            .AttributeInfo = mdb.AttributeInfo
            .ItemCount = mdb.SchedulableItemCount
            ' Empty categories get weight 0, and the others start at half of MaxAllowedWeighting.
            ' For example, 10 / 2 = 5.0 becomes 5, while 9 / 2 = 4.5 becomes 4, because CInt
            ' rounds halves to even.
            .Weighting = CInt(If(mdb.SchedulableItemCount = 0, 0, .MaxAllowedWeighting / 2))
          End With
          newClock.Settings.CategoryWeightings.Add(catWrgt)
        Next
      End If

      Return newClock
    End Function

    ''' <summary>
    ''' Reads clock  Names from database
    ''' </summary>
    ''' <param name="silentMode">Is function being run silent?</param>
    ''' <returns>List of tuple where item 1 is the clock reference and item 2 the clock name</returns>
    Public Function ReadClockNames(stationId As Integer, silentMode As Boolean) As List(Of Tuple(Of Integer, String))
      ' Three nested Try blocks separate three failures, each reported with its own resource text:
      ' opening the connection, building the command and reading rows. A read failure still
      ' returns the rows collected before it, while the two outer failures return Nothing.
      Try
        Using cn As SqlConnection = Me._MyriadDatabase.GetNewDbConnection(False)
          Try
            Dim results As New List(Of Tuple(Of Integer, String))
            ' The status test keeps rows whose ItemStatus is NULL explicitly, because a plain <>
            ' comparison against NULL is unknown in SQL and would drop them.
            Dim cmndTxt As New StringBuilder($"Select ClockReference,ClockName FROM Clocks WHERE ClockReference>0 " &
             $" And (ItemStatus Is NULL Or ItemStatus<>@NotItemStatus) ")
            ' A stationId of -1 reads clocks for all stations. The ordering groups the names by
            ' station, then alphabetically within each station.
            If stationId <> -1 Then cmndTxt.Append(" And StationId=@stationId")
            cmndTxt.Append($" ORDER BY StationId,ClockName")

            Using cmnd As New SqlCommand(cmndTxt.ToString, cn)


              If stationId <> -1 Then cmnd.Parameters.AddWithValue("@stationid", stationId)

              Dim notInItemStatus As Integer = 32768
              ' The excluded status value is bound as a typed Int parameter rather than through
              ' AddWithValue.
              cmnd.Parameters.Add("@NotItemStatus", SqlDbType.Int).Value = notInItemStatus

              Try
                Using dataReader As SqlDataReader = cmnd.ExecuteReader
                  While dataReader.Read
                    Dim clockReference As Integer = DatabaseMethods.SafeItem(dataReader, "clockReference", 0)
                    Dim clockName As String = DatabaseMethods.SafeItem(dataReader, "ClockName", "")
                    ' Rows with a non-positive reference or an empty name are dropped. VB string
                    ' comparison treats Nothing as "", so clockName > "" is false for both Nothing
                    ' and "".
                    If clockReference > 0 And clockName > "" Then
                      results.Add(New Tuple(Of Integer, String)(clockReference, clockName))
                    End If
                  End While
                End Using
              Catch ex As Exception
                ReportError(My.Resources.DatabaseResources.ReadingClockNamesFromDatabaseText, ex, silentMode, False)
              End Try
            End Using

            ' This may be an empty list, which means no clocks matched, as distinct from Nothing,
            ' which means the connection or command failed.
            Return results

          Catch ex As Exception
            ReportError(My.Resources.DatabaseResources.CreatingSqlCommandToReadClockNamesFromDatabaseText, ex, silentMode)
            Return Nothing
          End Try


        End Using
      Catch ex As Exception
        ReportError(My.Resources.DatabaseResources.OpeningConnectionToDatabaseToReadClockNamesText, ex, silentMode, False)
      End Try
      Return Nothing
    End Function

    ''' <summary>
    ''' Reads a Clock   name from database - HC site version
    ''' </summary>
    ''' <param name="clockReference">ClockReference of the clock to read from database</param>
    ''' <param name="silentMode">Is function being run silent?</param>
    ''' <returns>ClockName or null</returns>
    Public Function ReadClockName(clockReference As Integer, silentMode As Boolean) As String
      Try
        Using cn As SqlConnection = Me._MyriadDatabase.GetNewDbConnection(False)
          Try
            Dim clockName As String = Nothing
            ' Only the first matching row is read.
            Dim cmndTxt As New StringBuilder($"Select ClockName FROM Clocks WHERE ClockReference=@ClockReference ")

            Using cmnd As New SqlCommand(cmndTxt.ToString, cn)
              cmnd.Parameters.AddWithValue("@ClockReference", clockReference)

              Try
                Using dataReader As SqlDataReader = cmnd.ExecuteReader
                  If dataReader.Read Then
                    clockName = DatabaseMethods.SafeItem(dataReader, "ClockName", "")
                  End If
                End Using
              Catch ex As Exception
                ReportError(My.Resources.DatabaseResources.ReadingClockNameFromDatabaseText, ex, silentMode, False)
              End Try
            End Using

            ' Nothing here means either that no row matched or that the read failed and was
            ' reported; a matching row yields SafeItem's value with "" as its fallback.
            Return clockName

          Catch ex As Exception
            ReportError(My.Resources.DatabaseResources.CreatingSqlCommandToReadClockNameFromDatabaseText, ex, silentMode)
            Return Nothing
          End Try


        End Using
      Catch ex As Exception
        ReportError(My.Resources.DatabaseResources.OpeningConnectionToDatabaseToReadClockNameText, ex, silentMode, False)
      End Try
      Return Nothing
    End Function

    ''' <summary>
    ''' Reads a Clock   name from database - HC site version
    ''' </summary>
    ''' <param name="guid">Guid of the clock to read from database</param>
    ''' <param name="silentMode">Is function being run silent?</param>
    ''' <returns>ClockName or null</returns>
    Public Function ReadClockNameByGuid(guid As String, silentMode As Boolean) As String
      Try
        Using cn As SqlConnection = Me._MyriadDatabase.GetNewDbConnection(False)
          Try
            Dim clockName As String = Nothing
            ' Same lookup as ReadClockName, keyed on the guid column instead of the clock
            ' reference.
            Dim cmndTxt As New StringBuilder($"SELECT ClockName FROM Clocks WHERE guid=@guid ")

            Using cmnd As New SqlCommand(cmndTxt.ToString, cn)
              ' The guid text is bound unchanged, so callers pass the string form of the clock's
              ' GUID.
              cmnd.Parameters.AddWithValue("@guid", guid)

              Try
                Using dataReader As SqlDataReader = cmnd.ExecuteReader
                  If dataReader.Read Then
                    clockName = DatabaseMethods.SafeItem(dataReader, "ClockName", "")
                  End If
                End Using
              Catch ex As Exception
                ReportError(My.Resources.DatabaseResources.ReadingClockNameFromDatabaseText, ex, silentMode, False)
              End Try
            End Using

            Return clockName

          Catch ex As Exception
            ReportError(My.Resources.DatabaseResources.CreatingSqlCommandToReadClockNameFromDatabaseText, ex, silentMode)
            Return Nothing
          End Try


        End Using
      Catch ex As Exception
        ReportError(My.Resources.DatabaseResources.OpeningConnectionToDatabaseToReadClockNameText, ex, silentMode, False)
      End Try
      Return Nothing
    End Function

    ''' <summary>
    ''' Reads a Clock guid from database - HC site version
    ''' </summary>
    ''' <param name="clockReference">ClockReference of the clock to read from database</param>
    ''' <param name="silentMode">Is function being run silent?</param>
    ''' <returns>ClockGuid or null</returns>
    Public Function ReadClockGuid(clockReference As Integer, silentMode As Boolean) As Guid
      Try
        Using cn As SqlConnection = Me._MyriadDatabase.GetNewDbConnection(False)
          Try
            ' Guid.Empty is the not-found value, so callers test against it rather than against
            ' Nothing.
            Dim tempGuid As Guid = Guid.Empty
            Dim cmndTxt As String = "SELECT [Guid] FROM Clocks WHERE ClockReference=@ClockReference"

            Using cmnd As New SqlCommand(cmndTxt, cn)
              cmnd.Parameters.AddWithValue("@ClockReference", clockReference)

              Try
                Using dataReader As SqlDataReader = cmnd.ExecuteReader
                  If dataReader.Read Then
                    tempGuid = DatabaseMethods.SafeItem(dataReader, "Guid", Guid.Empty)
                  End If
                End Using
              Catch ex As Exception
                ReportError(My.Resources.DatabaseResources.ReadingClockGuidFromDatabaseText, ex, silentMode, False)
              End Try
            End Using

            Return tempGuid

          Catch ex As Exception
            ReportError(My.Resources.DatabaseResources.CreatingSqlCommandToReadClockGuidFromDatabaseText, ex, silentMode)
            ' In a Guid function, Return Nothing yields Guid.Empty, so a failure looks the same to
            ' callers as a missing clock.
            Return Nothing
          End Try


        End Using
      Catch ex As Exception
        ReportError(My.Resources.DatabaseResources.OpeningConnectionToDatabaseToReadClockGuidText, ex, silentMode, False)
      End Try
      Return Nothing
    End Function

    ''' <summary>
    ''' Reads a Clock reference from database - HC site version
    ''' </summary>
    ''' <param name="guid">Guid of the clock to read from database</param>
    ''' <param name="silentMode">Is function being run silent?</param>
    ''' <returns>Clock reference or 0</returns>
    Public Function ReadClockReference(guid As String, silentMode As Boolean) As Integer
      Try
        Using cn As SqlConnection = Me._MyriadDatabase.GetNewDbConnection(False)
          Try
            ' Assigning Nothing to an Integer gives 0, which serves both as not found and as the
            ' failure result.
            Dim retVal As Integer = Nothing
            Dim cmndTxt As String = "SELECT ClockReference FROM Clocks WHERE [Guid]=@Guid"

            Using cmnd As New SqlCommand(cmndTxt, cn)
              cmnd.Parameters.AddWithValue("@Guid", guid)

              Try
                Using dataReader As SqlDataReader = cmnd.ExecuteReader
                  If dataReader.Read Then
                    retVal = DatabaseMethods.SafeItem(dataReader, "ClockReference", 0)
                  End If
                End Using
              Catch ex As Exception
                ReportError(My.Resources.DatabaseResources.ReadingClockReferenceFromDatabaseText, ex, silentMode, False)
              End Try
            End Using

            Return retVal

          Catch ex As Exception
            ReportError(My.Resources.DatabaseResources.CreatingSqlCommandToReadClockReferenceFromDatabaseText, ex, silentMode)
            Return Nothing
          End Try


        End Using
      Catch ex As Exception
        ReportError(My.Resources.DatabaseResources.OpeningConnectionToDatabaseToReadClockReferenceText, ex, silentMode, False)
      End Try
      ' Returns 0, the same value used for a missing clock.
      Return Nothing
    End Function

    ''' <summary>
    ''' will always read schedule rules from database if connection to database missing
    ''' </summary>
    ''' <param name="clockReference">Clock reference to read</param>
    ''' <param name="clockGuid">The GUID reference for this Clock, used when no ClockReference is supplied</param>
    ''' <param name="attributesStationId">Station attributes id used to find attributes if original station was deleted</param>
    ''' <param name="expandClockInClock">when true expand clocks in clocks and return full list of items. useful when passing clock to clockman</param>
    ''' <param name="silentMode"></param>
    ''' <returns></returns>
    Public Function ReadClock(clockReference As Integer, clockGuid As String, attributesStationId As Integer, expandClockInClock As Boolean, silentMode As Boolean) As ObjectResult(Of Clock)

      ' Missing prerequisites come back as failed results carrying a message instead of throwing.
      If Me._MyriadDatabase Is Nothing Then
        Return New ObjectResult(Of Clock) With {.FailMessage = My.Resources.DatabaseResources.NoDatabaseObjectText}
      End If

      ' A positive clock reference takes priority, and the GUID is used only when the reference is
      ' zero or negative.
      If clockReference <= 0 AndAlso String.IsNullOrWhiteSpace(clockGuid) Then
        Return New ObjectResult(Of Clock) With {.FailMessage = My.Resources.DatabaseResources.NoClockReferenceOrGuidSuppliedText}
      End If

      Try
        Using cn As SqlConnection = Me._MyriadDatabase.GetNewDbConnection(False)
          ' Only the column name is appended to the text; both lookup values are sent as
          ' parameters.
          Dim cmndTxt As String = "Select * FROM Clocks WHERE "
          If clockReference > 0 Then
            cmndTxt &= "ClockReference=@clockReference"
          Else
            cmndTxt &= "Guid=@Guid"
          End If
          Dim newClock As Clock
          Using cmnd As New SqlClient.SqlCommand(cmndTxt, cn)
            If clockReference > 0 Then
              cmnd.Parameters.AddWithValue("@clockReference", clockReference)
            Else
              cmnd.Parameters.AddWithValue("@Guid", clockGuid)
            End If
            Try
              Using dataReader As SqlDataReader = DatabaseMethods.ExecuteReaderRetry(cmnd, 5, 250)
                If dataReader.Read Then
                  ' Only the first returned row is used, and attributesStationId is handed on for
                  ' the attribute lookup inside FillClockFromReader.
                  newClock = FillClockFromReader(dataReader, attributesStationId)
                  If newClock Is Nothing Then
                    Return New ObjectResult(Of Clock) With {.FailMessage = My.Resources.DatabaseResources.ClockCouldNotBeReadFromDatabaseText}
                  End If
                Else
                  Return New ObjectResult(Of Clock) With {.FailMessage = $"{String.Format(My.Resources.DatabaseResources.Clock0NotFoundInDatabaseText, clockReference)}"}
                End If
              End Using
            Catch ex As Exception
              ' Reader errors become a failed result that carries both the reported text and the
              ' exception.
              Dim errorText As String = ReportError(String.Format(My.Resources.DatabaseResources.ReadingClock0Text, clockReference), ex, silentMode, False)
              Return New ObjectResult(Of Clock)(errorText, ex)
            End Try
          End Using

          ' The rules are read on the same connection only after the clock reader has been
          ' disposed, since a connection without MARS cannot run a second command while a reader
          ' is open. The Boolean result is not checked, so the clock is still returned if rule
          ' reading fails.
          ReadClockScheduleRulesFromConnection(cn, newClock, silentMode)

          ' Line rows are loaded only for advanced clocks; other clock types are returned without
          ' items from this method.
          If newClock.ClockType = ClockInfo.ClockTypeEnum.AdvancedClock Then
            ' Lines are fetched by the clock's own reference, so a clock found by GUID still gets
            ' its lines, and LineNumber ordering keeps them in sequence.
            Using cmnd As New SqlClient.SqlCommand("Select * FROM ClockItems WHERE ClockReference=@ClockReference ORDER BY LineNumber", cn)
              cmnd.Parameters.AddWithValue("@ClockReference", newClock.ClockReference)
              Try
                Using dataReader As SqlDataReader = DatabaseMethods.ExecuteReaderRetry(cmnd, 5, 250)
                  While dataReader.Read
                    Dim logItem As LogItem = FillClockLineFromReader(dataReader, silentMode)
                    If logItem IsNot Nothing Then
                      ' With expansion on, a nested clock line is not added itself. Instead the
                      ' nested clock is read by the reference in Information(1) and the GUID in
                      ' ItemReference, recursively expanded because True is passed, and its lines
                      ' are appended in place. A nested clock that cannot be read contributes
                      ' nothing.
                      If expandClockInClock AndAlso logItem.ItemType = MyriadItemTypes.Clock Then
                        Dim nextClock = ReadClock(CInt(logItem.Information(1)), logItem.ItemReference, attributesStationId, True, silentMode)?.Result
                        If nextClock IsNot Nothing AndAlso String.IsNullOrWhiteSpace(logItem.ItemReference) Then logItem.ItemReference = nextClock.Guid.ToString
                        If nextClock IsNot Nothing Then
                          For Each ni As LogItem In nextClock.ClockItems
                            newClock.ClockItems.Add(ni)
                          Next
                        End If
                      Else
                        ' Without expansion, a nested clock stays as one line. A missing GUID is
                        ' filled from the reference in Information(1) through ReadClockGuid, which
                        ' opens a separate connection; a Guid.Empty result leaves it unset.
                        If logItem.ItemType = MyriadItemTypes.Clock AndAlso String.IsNullOrWhiteSpace(logItem.ItemReference) Then
                          Dim tempGuid As Guid = ReadClockGuid(CInt(logItem.Information(1)), silentMode)
                          If tempGuid <> Guid.Empty Then logItem.ItemReference = tempGuid.ToString
                        End If
                        newClock.ClockItems.Add(logItem)
                      End If
                    End If
                  End While
                End Using
              Catch ex As Exception
                ' An error while reading lines discards the whole clock, including lines already
                ' collected.
                Dim errorText As String = ReportError(String.Format(My.Resources.DatabaseResources.ReadingLinesForClock0Text, newClock.ClockName), ex, silentMode, False)
                Return New ObjectResult(Of Clock)(errorText, ex)
              End Try
            End Using
          End If

          Return New ObjectResult(Of Clock)(newClock)
        End Using
      Catch ex As Exception
        ' This catch covers opening the connection and anything the inner handlers do not catch.
        Dim errorText As String = ReportError(String.Format(My.Resources.DatabaseResources.GettingAnAsynchronousConnectionToDatabaseToReadClockText, clockReference), ex, silentMode, False)
        Return New ObjectResult(Of Clock)(errorText, ex)
      End Try
    End Function

    ''' <summary>
    ''' Fills the clock schedule rules from existing connection to source
    ''' </summary>
    ''' <param name="cn">The DB connection to read from</param>
    ''' <param name="newClock">The clock to load rules into</param>
    ''' <returns></returns>
    Private Function ReadClockScheduleRulesFromConnection(cn As SqlConnection, newClock As Clock, silentMode As Boolean) As Boolean
      Dim selectedClock As Clock = newClock
      ' Only song and link rules are read, with one query per item type.
      Dim ruleAttributeItemTypes As MyriadItemTypes() = {MyriadItemTypes.Song, MyriadItemTypes.Link}

      For Each itemType As MyriadItemTypes In ruleAttributeItemTypes
        ' Ordering by AttributeNumber and then RuleIndex makes each attribute's rules arrive
        ' together and in index order. The set-switching logic below depends on this.
        Using cmndRules As New SqlClient.SqlCommand("SELECT * FROM ScheduleRules WHERE StationId=@stationId AND itemType=@itemType AND setType=@setType AND setReference=@setReference ORDER BY AttributeNumber,RuleIndex", cn)
          cmndRules.Parameters.AddWithValue("@stationId", selectedClock.StationId)
          cmndRules.Parameters.AddWithValue("@itemType", CInt(itemType))
          cmndRules.Parameters.AddWithValue("@setType", 2001)
          cmndRules.Parameters.AddWithValue("@setReference", selectedClock.ClockReference)
          Try
            Dim currentRuleSet As Rules.RuleSet = Nothing
            Using ruleReader As SqlDataReader = DatabaseMethods.ExecuteReaderRetry(cmndRules, 5, 250)
              While ruleReader.Read
                Dim attributeNumber As Integer = DatabaseMethods.SafeItem(ruleReader, "attributeNumber", 0)
                'create new rulset if attribute changes
                If currentRuleSet Is Nothing OrElse currentRuleSet.AttributeNumber <> attributeNumber Then
                  ' When the attribute changes, any set already registered on the clock for that
                  ' attribute is reused; otherwise a new ClockCategory set is created and
                  ' registered. For example, rows for attributes 3, 3 and 5 put two rules in the
                  ' set for 3 and then one in the set for 5.
                  If itemType = MyriadItemTypes.Link Then
                    If Not selectedClock.LinkCategoryRules.TryGetValue(attributeNumber, currentRuleSet) Then
                      currentRuleSet = New Rules.RuleSet(CType(itemType, MediaItemTypes), Rules.RuleSet.SetTypeEnum.ClockCategory, selectedClock.ClockReference, attributeNumber)
                      selectedClock.LinkCategoryRules.Add(attributeNumber, currentRuleSet)
                    End If
                  ElseIf itemType = MyriadItemTypes.Song Then
                    If Not selectedClock.SongCategoryRules.TryGetValue(attributeNumber, currentRuleSet) Then
                      currentRuleSet = New Rules.RuleSet(CType(itemType, MediaItemTypes), Rules.RuleSet.SetTypeEnum.ClockCategory, selectedClock.ClockReference, attributeNumber)
                      selectedClock.SongCategoryRules.Add(attributeNumber, currentRuleSet)
                    End If
                  End If
                End If
                ' itemType is always Song or Link here, so a set has always been found or created
                ' by this point.
                If currentRuleSet Is Nothing = False Then
                  Dim newRule As Rules.RuleBase = ReadRuleFromReader(ruleReader)
                  If newRule IsNot Nothing Then
                    currentRuleSet.OverrideDefaultRules = True ' if we encounter a rule then override the defaults irrespective
                    ' A NoRulesRule wipes the rules gathered so far for that attribute, but later
                    ' rows are still added. For example, rows of rule A, NoRules and rule B leave
                    ' only B in the set, with OverrideDefaultRules set to true.
                    If TypeOf newRule Is Rules.NoRulesRule Then
                      currentRuleSet.Rules.Clear() 'if we find a "norules" then we empty the list
                    Else
                      currentRuleSet.Rules.Add(newRule)
                    End If
                  End If
                End If
              End While
            End Using
          Catch ex As Exception
            ' An error ends the loop and returns False. When the link query fails, the song rules
            ' already loaded stay on the clock.
            ReportError(String.Format(My.Resources.RuleResources.Reading0CategoryRulesForClock1Text, EnumDescription(itemType), selectedClock.ClockName), ex, silentMode, False)
            Return False
          End Try
        End Using
      Next
      Return True
    End Function

    Private Function FillClockLineFromReader(reader As SqlDataReader, silentMode As Boolean) As LogItem
      ' Type and chain type are read first, because the defaults for the Information slots below
      ' depend on ItemType.
      Dim newLogItem As LogItem = New LogItem() With {.ItemType = DatabaseMethods.SafeItem(reader, "Type", MyriadItemTypes.Null), .ChainType = DatabaseMethods.SafeItem(reader, "ChainType", LogItemChainTypeEnum.Auto)}
      With newLogItem
        .MediaId = DatabaseMethods.SafeItem(reader, "MediaId", 0)
        .ItemReference = DatabaseMethods.SafeItem(reader, "ItemReference", DirectCast(Nothing, String))
        ' An empty reference is normalised to Nothing, so an empty column and a missing one look
        ' the same to callers.
        If .ItemReference = "" Then .ItemReference = Nothing
        ' The column holds a length in seconds as a floating-point number; for example, 185.5
        ' becomes 3 minutes 5.5 seconds.
        .ReferenceLength = TimeSpan.FromSeconds(DatabaseMethods.SafeItem(reader, "ReferenceLength", 0.0))
        Dim tempReferenceDate As Date = DatabaseMethods.SafeItem(reader, "ReferenceDateUtc", Date.MinValue)
        ' Date.MinValue marks the absence of a date. A stored date is tagged as UTC because the
        ' reader returns it without a kind.
        If tempReferenceDate > Date.MinValue Then .ReferenceDateTimeUtc = DateTime.SpecifyKind(tempReferenceDate, DateTimeKind.Utc)
        ' Each line has six numeric Information slots and six text InformationString slots, read
        ' from numbered columns.
        For cnt As Integer = 1 To 6
          Dim defaultValue As Integer = 0
          Select Case .ItemType
            ' These values are the fallbacks handed to SafeItem. For Link, Song and type 42, slot
            ' 1 falls back to 0 and slots 2 to 6 fall back to -1, so a Song with no Information3
            ' value gets -1. For types 4 and 14, only slot 2 falls back to -1.
            Case MyriadItemTypes.Link, MyriadItemTypes.Song, CType(42, MyriadItemTypes)
              defaultValue = If(cnt >= 2 And cnt <= 6, -1, 0)
            Case CType(4, MyriadItemTypes), CType(14, MyriadItemTypes)
              defaultValue = If(cnt = 2, -1, 0)
            Case Else
          End Select
          .Information(cnt) = DatabaseMethods.SafeItem(reader, "Information" & cnt.ToString, CSng(defaultValue))
          .InformationString(cnt) = DatabaseMethods.SafeItem(reader, "InformationString" & cnt.ToString, "")
        Next
      End With
      ' Settings is an optional JSON column holding extra per-line settings, which are applied
      ' after the columns have been read.
      Dim jsonSettings As String = DatabaseMethods.SafeItem(reader, "Settings", DirectCast(Nothing, String))
      ' The comparison is false for both Nothing and "", so lines without settings skip
      ' deserialisation.
      If jsonSettings > "" Then
        Try
          ' Malformed JSON is swallowed by the empty Catch, and the line is still returned with
          ' its column values.
          Dim lis As ClockItemSettings = JsonConvert.DeserializeObject(Of ClockItemSettings)(jsonSettings)
          If lis IsNot Nothing Then lis.SetIntoLogItem(newLogItem)
        Catch
        End Try
      End If

      Return newLogItem
    End Function


  End Class
End Namespace
