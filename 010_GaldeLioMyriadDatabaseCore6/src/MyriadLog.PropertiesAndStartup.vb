' Keeps one station's log state and maps it to that station's SQL tables, and provides helpers
' that locate log items by their sequence position. The constructor must run in order: the
' database first, then the settings, which fill the item-type cache, then the station info, which
' looks up the attributes id through the database, then the station id, which picks the table
' names used by every query below. Items are ordered by the pair (SequenceBase, SequenceIndex);
' index 0 is the hour-start row. Each read opens its own connection and returns an empty
' LogItemSequence, or 0, when no row matches or any exception occurs.
Option Compare Text

Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Threading
Imports GaldeLio.Common6.DatabaseMethods
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadDatabaseCore6.My.Resources

Partial Public Class MyriadLog
    Implements ILog

    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Every setter in this class calls this only after the stored value has actually changed, so
    ''' bindings get one notification per real change.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Public Event ItemChangedEvent As ILog.ItemChangedEventEventHandler Implements ILog.ItemChangedEvent


    ''' <summary>
    ''' Public so code outside the class can raise the log's item-changed event with this log as the
    ''' sender.
    ''' </summary>
    Public Sub TriggerItemChangedEvent(ByVal e As ILog.LogItemChangedEventArgs)
        RaiseEvent ItemChangedEvent(Me, e)
    End Sub

    Public Event HoursChangedEvent As ILog.HoursChangedEventEventHandler Implements ILog.HoursChangedEvent

    Public Sub TriggerHoursChangedEvent(ByVal e As ILog.LogHoursChangedEventArgs)
        RaiseEvent HoursChangedEvent(Me, e)
    End Sub

    ''' <summary>
    ''' The setter is private; only the constructor and Shutdown assign it, and it does no change
    ''' check or notification.
    ''' </summary>
    Public Property MyriadDatabase() As MyriadDatabase
        Get
            Return _MyriadDatabase
        End Get
        Private Set(value As MyriadDatabase)
            _MyriadDatabase = value
        End Set
    End Property


    ''' <summary>
    ''' Returns the same field as MyriadDatabase, typed as the base class for ILog consumers.
    ''' </summary>
    Public ReadOnly Property MyriadDatabaseBasic() As MyriadDatabaseBase Implements ILog.MyriadDatabaseBasic
        Get
            Return _MyriadDatabase
        End Get
    End Property

    Private _StationInfo As StationInfo
    Public Property StationInfo() As StationInfo Implements ILog.StationInfo
        Get
            Return _StationInfo
        End Get
        Set(ByVal value As StationInfo)
            ' When the stored info is Nothing, the branch always runs, even for a Nothing value,
            ' so both notifications fire on the first assignment.
            If _StationInfo Is Nothing OrElse Not _StationInfo.Equals(value) Then
                _StationInfo = value
                ' The attributes id needs the database, which is why the constructor assigns
                ' MyriadDatabase before StationInfo; without a database or info it falls back to
                ' 0.
                If _StationInfo Is Nothing OrElse _MyriadDatabase Is Nothing Then
                    _AttributesStationId = 0
                Else
                    _AttributesStationId = _MyriadDatabase.GetStationAttributesId(_StationInfo.StationId)
                End If
                NotifyPropertyChanged("StationInfo")
                NotifyPropertyChanged("AttributesStationId")
            End If
        End Set
    End Property

    Private _AttributesStationId As Integer = 0
    ''' <summary>
    ''' Read-only, and changed only through the StationInfo setter, which raises its notification
    ''' together with StationInfo's.
    ''' </summary>
    Public ReadOnly Property AttributesStationId() As Integer Implements ILog.AttributesStationId
        Get
            Return _AttributesStationId
        End Get
    End Property


    Private _StationId As Integer
    Public Property StationId() As Integer Implements ILog.StationId
        Get
            Return _StationId
        End Get
        Private Set(ByVal Value As Integer)
            ' The field starts at 0 and the table-name fields start at the station-0 names, so
            ' assigning 0 changes nothing. Station 3 gives "Log3" and "LogNotes3".
            If Not _StationId.Equals(Value) Then
                _StationId = Value
                TableName = GetLogTableName(_StationId)
                NotesTableName = GetLogNotesTableName(_StationId)
                NotifyPropertyChanged("StationId")
            End If
        End Set
    End Property

    Private _StationSettings As StationSettings
    Public Property StationSettings() As StationSettings Implements ILog.StationSettings
        Get
            Return _StationSettings
        End Get
        Set(ByVal value As StationSettings)
            ' Any change, including Nothing from Shutdown, rebuilds the item-type cache before
            ' listeners are told.
            If _StationSettings Is Nothing OrElse Not _StationSettings.Equals(value) Then
                _StationSettings = value
                CacheItemTypeDetails()
                NotifyPropertyChanged("StationSettings")
            End If
        End Set
    End Property

    Private _MyriadItemTypeDetailsDictionary As New ObservableDictionary(Of MyriadItemTypes, MyriadItemTypeDetailsClass)
    Public ReadOnly Property MyriadItemTypeDetailsDictionary() As ObservableDictionary(Of MyriadItemTypes, MyriadItemTypeDetailsClass) Implements ILog.MyriadItemTypeDetailsDictionary
        Get
            Return _MyriadItemTypeDetailsDictionary
        End Get
    End Property

    ''' <summary>
    ''' The cache is cleared first, so settings of Nothing leave it empty. Otherwise it holds one
    ''' entry per MyriadItemTypes value; the other names of a member share its entry.
    ''' </summary>
    Protected Friend Sub CacheItemTypeDetails()
        MyriadItemTypeDetailsDictionary.Clear()
        If StationSettings IsNot Nothing Then
            Dim itemTypeDetailsDict As New Dictionary(Of MyriadItemTypes, MyriadItemTypeDetailsClass)
            For Each itemtype As MyriadItemTypes In [Enum].GetValues(GetType(MyriadItemTypes))
                itemTypeDetailsDict(itemtype) = StationSettings.GetMyriadItemTypeDetails(itemtype)
            Next
            MyriadItemTypeDetailsDictionary.AddRange(itemTypeDetailsDict)
        End If
    End Sub

    Private _MediaEngineSettings As MyriadMediaEngineCore6.MediaEngineSettings
    Public Property MediaEngineSettings() As MyriadMediaEngineCore6.MediaEngineSettings
        Get
            Return _MediaEngineSettings
        End Get
        Private Set(ByVal value As MyriadMediaEngineCore6.MediaEngineSettings)
            ' Uses reference identity, not Equals, so only a different instance counts as a
            ' change.
            If Not _MediaEngineSettings Is value Then
                _MediaEngineSettings = value
                NotifyPropertyChanged("MediaEngineSettings")
            End If
        End Set
    End Property


    Private _QaeState As QaeState
    Public Property QaeState() As QaeState
        Get
            Return _QaeState
        End Get
        Set(ByVal value As QaeState)
            ' Same pattern as the other setters: assigning when the field is Nothing always
            ' notifies, and after that Equals decides.
            If _QaeState Is Nothing OrElse Not _QaeState.Equals(value) Then
                _QaeState = value
                NotifyPropertyChanged("QaeState")
            End If
        End Set
    End Property

    Private _OnAirControl As OnAirControl
    Public Property OnAirControl() As OnAirControl
        Get
            Return _OnAirControl
        End Get
        Set(ByVal value As OnAirControl)
            If _OnAirControl Is Nothing OrElse Not _OnAirControl.Equals(value) Then
                _OnAirControl = value
                NotifyPropertyChanged("OnAirControl")
            End If
        End Set
    End Property
    ''' <summary>
    ''' A negative id gives Nothing, 0 gives the base table "Log", and a positive id appends its
    ''' invariant digits, for example 12 gives "Log12".
    ''' </summary>
    Public Shared Function GetLogTableName(ByVal logStationId As Integer) As String
        If logStationId < 0 Then
            Return Nothing
        ElseIf logStationId = 0 Then
            Return "Log"
        Else
            Return "Log" & logStationId.ToInvariantString
        End If
    End Function

    ''' <summary>
    ''' Follows the same rules as GetLogTableName, so a station's log and notes names always share
    ''' the suffix: 12 gives "LogNotes12".
    ''' </summary>
    Public Shared Function GetLogNotesTableName(ByVal logStationId As Integer) As String
        If logStationId < 0 Then
            Return Nothing
        ElseIf logStationId = 0 Then
            Return "LogNotes"
        Else
            Return "LogNotes" & logStationId.ToInvariantString
        End If
    End Function

    ''' <summary>
    ''' Rewrites SQL that names the station-0 tables to use this station's tables. "[Log]" is
    ''' replaced first; it ends with the bracket, so it never matches inside "[LogNotes]". For
    ''' station 3, "SELECT * FROM [Log] JOIN [LogNotes]" becomes "SELECT * FROM [Log3] JOIN
    ''' [LogNotes3]".
    ''' </summary>
    Public Function ProcessSqlString(sqlString As String) As String
        Return Replace(Replace(sqlString, "[Log]", "[" & _TableName & "]"), "[LogNotes]", "[" & _NotesTableName & "]")
    End Function

    Private _TableName As String = "Log"
    Public Property TableName As String
        Get
            Return _TableName
        End Get
        Private Set(value As String)
            ' Set only by the StationId setter, so it always matches the current station.
            If _TableName Is Nothing OrElse Not _TableName.Equals(value) Then
                _TableName = value
                NotifyPropertyChanged("TableName")
            End If
        End Set
    End Property

    Private _NotesTableName As String = "LogNotes"
    Public Property NotesTableName As String
        Get
            Return _NotesTableName
        End Get
        Set(value As String)
            If _NotesTableName Is Nothing OrElse Not _NotesTableName.Equals(value) Then
                _NotesTableName = value
                NotifyPropertyChanged("NotesTableName")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Builds the query for a change notification over an inclusive range of log positions. The
    ''' query text names the station-0 table [Log].
    ''' </summary>
    Public Shared Function GetSqlNotificationParams(ByVal startItem As LogItemSequence, ByVal endItem As LogItemSequence, ByVal exceptLocationId As Integer?) As SqlNotification.NotificationParams
        Dim sql As String = "SELECT dbo.[Log].[LastModifiedDateUtc] FROM dbo.[Log] "
        ' Lower bound: rows after the start position in its hour, plus that hour's index-0
        ' hour-start row. Upper bound: rows up to the end position. For start (100,5) and end
        ' (102,3), it matches (100,0), (100,5) onward, all of hour 101, and (102,0) to (102,3).
        sql += "WHERE (( ( (dbo.[Log].[SequenceBase]=@StartSequenceBase And (dbo.[Log].[SequenceIndex]=0 OR dbo.[Log].[SequenceIndex]>=@StartSequenceIndex))"
        sql += " OR ( dbo.[Log].[SequenceBase]>@StartSequenceBase))"
        sql += " AND ((dbo.[Log].[SequenceBase]=@EndSequenceBase And dbo.[Log].[SequenceIndex]<=@EndSequenceIndex)"
        sql += " OR ( dbo.[Log].[SequenceBase]<@EndSequenceBase))"
        sql += ")"
        ' Excludes rows last edited at the given location. Rows whose LastEditLocationId is NULL
        ' are kept, because a NULL comparison alone would drop them.
        If exceptLocationId.HasValue Then
            sql += " AND (dbo.[Log].[LastEditLocationId] IS NULL OR dbo.[Log].[LastEditLocationId]<>@ExceptLocationid)"
        End If
        sql += ")"
        sql += " ORDER BY dbo.[Log].[SequenceBase],dbo.[Log].[SequenceIndex];"
        ' The parameter names must match the placeholders in the text. @ExceptLocationid is added
        ' only when the filter clause was appended.
        Dim prms As New List(Of SqlNotification.NotificationParameter) From {New SqlNotification.NotificationParameter("@StartSequenceBase", startItem.SequenceBase), New SqlNotification.NotificationParameter("@StartSequenceIndex", startItem.SequenceIndex), New SqlNotification.NotificationParameter("@EndSequenceBase", endItem.SequenceBase), New SqlNotification.NotificationParameter("@EndSequenceIndex", endItem.SequenceIndex)}
        If exceptLocationId.HasValue Then prms.Add(New SqlNotification.NotificationParameter("@ExceptLocationid", exceptLocationId.Value))
        Return New SqlNotification.NotificationParams(sql, prms)
    End Function

    ''' <summary>
    ''' The info argument must not be Nothing, because its StationId is read directly.
    ''' </summary>
    Friend Sub New(ByVal database As MyriadDatabase, ByVal info As StationInfo, ByVal settings As StationSettings, ByVal engineSettings As MyriadMediaEngineCore6.MediaEngineSettings)
        Me.MyriadDatabase = database
        Me.StationSettings = settings
        Me.StationInfo = info
        ' Sets TableName and NotesTableName before any query can run. OnAirControl below is built
        ' with this id, so it has to come after.
        Me.StationId = info.StationId
        Me.MediaEngineSettings = engineSettings
        Me.OnAirControl = New OnAirControl(database, StationId)
    End Sub

    ''' <summary>
    ''' Does no work and always reports success.
    ''' </summary>
    Public Function Startup(silentMode As Boolean) As Boolean
        Return True
    End Function


    ''' <summary>
    ''' Each reference is cleared through its setter, so listeners see the change. The Nothing
    ''' checks skip redundant notifications from setters that would otherwise notify again on
    ''' Nothing. Clearing StationSettings also empties the item-type cache.
    ''' </summary>
    Public Sub Shutdown()
        If _MyriadDatabase IsNot Nothing Then Me.MyriadDatabase = Nothing
        If _QaeState IsNot Nothing Then Me.QaeState = Nothing
        If _MediaEngineSettings IsNot Nothing Then Me.MediaEngineSettings = Nothing
        If _OnAirControl IsNot Nothing Then Me.OnAirControl = Nothing
        If _StationSettings IsNot Nothing Then Me.StationSettings = Nothing
    End Sub

    Private ReadOnly _UpdateHourStartTimesBackLog As New List(Of LogItemSequence)
    ''' <summary>
    ''' Each semaphore starts with one free slot, so a single holder at a time gets through a Wait.
    ''' </summary>
    Private _WritingItemStatusSemaphoreSlim As New SemaphoreSlim(1)
    Friend ReadOnly AutoScheduleActiveSemaphore As New SemaphoreSlim(1)
    Private ReadOnly _WriteAdRecLockSemaphore As New SemaphoreSlim(1)


    ''' <summary>
    ''' Builds a one-item hour containing only a synthetic hour-start row marked Bad, in LiveAssist
    ''' mode, with the non-scheduled show name. It gives callers a placeholder for an hour with no
    ''' stored items.
    ''' </summary>
    Public Function GetEmptyLogHour(Of T As {New, LogItem})(ByVal hourDateUtc As Date) As List(Of T)
        Dim retobject As New List(Of T)
        ' ToUniversalTime leaves a Utc-kind Date unchanged and shifts a Local or Unspecified one.
        ' The sequence base is then derived from that UTC value.
        Dim hourStartItem As New ILog.HourStartItem() With {.HourStartDateTimeUtc = hourDateUtc.ToUniversalTime()}
        hourStartItem.SequenceBase = LogItemSequence.GetSequenceBaseFromUtcDateTime(hourStartItem.HourStartDateTimeUtc)
        hourStartItem.ShowName = My.Resources.DatabaseResources.NonScheduledHourWithBracketsText
        hourStartItem.HourMode = DbCoreShared.QaeModeEnum.LiveAssist
        Dim startitem As T = hourStartItem.GetAsLogItem(Of T)()
        With startitem
            .ItemStatus = LogItemStatusEnum.Bad
            .EstimatedStartDateTimeUtc = hourDateUtc
        End With

        retobject.Add(startitem)
        Return retobject
    End Function

    ''' <summary>
    ''' Gives the hour-start position (index 0) for the hour base of the given UTC time.
    ''' </summary>
    Public Shared Function GetSequenceWithHourStartIndex(ByVal utcDateTime As Date) As LogItemSequence
        Return New LogItemSequence(LogItemSequence.GetSequenceBaseFromUtcDateTime(utcDateTime), HourStartIndex())
    End Function

    ''' <summary>
    ''' Gives the last possible position for the same base. It is useful as an inclusive upper bound
    ''' for that hour.
    ''' </summary>
    Public Shared Function GetSequenceWithLastIndex(ByVal utcDateTime As Date) As LogItemSequence
        Return New LogItemSequence(LogItemSequence.GetSequenceBaseFromUtcDateTime(utcDateTime), SequenceLastHourIndex())
    End Function

    ''' <summary>
    ''' The hour-start row always sits at index 0, before every ordinary item, which starts at
    ''' SequenceFirstHourIndex.
    ''' </summary>
    Public Shared Function HourStartIndex() As Integer
        Return 0
    End Function

    Public Shared Function SequenceFirstHourIndex() As Integer
        Return 1
    End Function

    ''' <summary>
    ''' The highest index an item in an hour can use: one below Integer.MaxValue.
    ''' </summary>
    Public Shared Function SequenceLastHourIndex() As Integer
        Return Integer.MaxValue - 1
    End Function

    Public Shared Function SequenceSplitFactor() As Single
        Return 8
    End Function

    ''' <summary>
    ''' Both overloads keep the base and replace the index with 0.
    ''' </summary>
    Public Shared Function GetSequencesHourStartIndex(ByVal sequencebase As Integer) As LogItemSequence
        Return New LogItemSequence(sequencebase, HourStartIndex)
    End Function
    Public Shared Function GetSequencesHourStartIndex(ByVal sequence As LogItemSequence) As LogItemSequence
        Return New LogItemSequence(sequence.SequenceBase, HourStartIndex)
    End Function

    ''' <summary>
    ''' Both overloads keep the base and replace the index with 1, the first ordinary item.
    ''' </summary>
    Public Shared Function GetSequencesFirstIndex(ByVal sequencebase As Integer) As LogItemSequence
        Return New LogItemSequence(sequencebase, SequenceFirstHourIndex)
    End Function
    Public Shared Function GetSequencesFirstIndex(ByVal sequence As LogItemSequence) As LogItemSequence
        Return New LogItemSequence(sequence.SequenceBase, SequenceFirstHourIndex)
    End Function

    ''' <summary>
    ''' Both overloads keep the base and replace the index with the maximum hour index.
    ''' </summary>
    Public Shared Function GetSequencesLastIndex(ByVal sequencebase As Integer) As LogItemSequence
        Return New LogItemSequence(sequencebase, SequenceLastHourIndex)
    End Function
    Public Shared Function GetSequencesLastIndex(ByVal sequence As LogItemSequence) As LogItemSequence
        Return New LogItemSequence(sequence.SequenceBase, SequenceLastHourIndex)
    End Function
    ''' <summary>
    ''' Looks up the Reference at an exact position. It returns 0 both when no row is found and when
    ''' any error occurs, so 0 cannot tell the two apart.
    ''' </summary>
    Public Function ReadItemReference(ByVal sequence As LogItemSequence) As Integer
        Dim returncode As Integer = 0
        Try
            Using dbConnection As SqlConnection = _MyriadDatabase.GetNewDbConnection(False)
                Dim sql As String = "SELECT TOP 1 Reference " & " FROM [" & _TableName & "] " & " WHERE (SequenceBase = @SequenceBase And SequenceIndex = @SequenceIndex)"
                Using sqlComm As New SqlCommand(sql, dbConnection)
                    sqlComm.Parameters.Add("@SequenceBase", SqlDbType.Int).Value = sequence.SequenceBase
                    sqlComm.Parameters.Add("@SequenceIndex", SqlDbType.Int).Value = sequence.SequenceIndex

                    Try
                        ' When no row matches, the scalar is Nothing and CInt gives 0. Any
                        ' exception from the retry helper is caught and also gives 0.
                        returncode = CInt(ExecuteScalarRetry(sqlComm, 5, 250))
                    Catch ex As Exception
                        returncode = 0
                    Finally
                        dbConnection.Close()
                    End Try
                End Using
            End Using
        Catch ex As Exception
            returncode = 0
        End Try

        Return returncode
    End Function

    ''' <summary>
    ''' Turns a Reference back into a position. It returns a default LogItemSequence when the
    ''' reference is missing or the read fails.
    ''' </summary>
    Public Function ReadItemSequence(ByVal reference As Integer) As LogItemSequence Implements ILog.ReadItemSequence
        Dim returncode As New LogItemSequence()

        Try
            Using dbConnection As SqlConnection = _MyriadDatabase.GetNewDbConnection(False)
                ' The table name comes from GetLogTableName(StationId), the same value the
                ' StationId setter stores in TableName.
                Dim sql As String = "SELECT TOP 1 [Reference],[SequenceBase],[SequenceIndex] FROM " & GetLogTableName(StationId) & " WHERE [Reference]=@Reference"
                Using sqlComm As New SqlCommand(sql, dbConnection)
                    sqlComm.Parameters.Add("@Reference", SqlDbType.Int).Value = reference

                    Try
                        Using sqlReader As SqlDataReader = ExecuteReaderRetry(sqlComm, 5, 250)
                            If sqlReader.Read Then
                                ' Returning from inside the Using blocks still runs the Finally
                                ' and disposes the reader and connection.
                                Return LogItemSequence.GetFromSqlReader(sqlReader)
                            Else
                                sqlReader.Close()
                            End If
                        End Using
                    Catch ex As Exception
                        Return New LogItemSequence
                    Finally
                        dbConnection.Close()
                    End Try
                End Using
            End Using
        Catch ex As Exception
            Return New LogItemSequence
        End Try

        Return returncode
    End Function

    ''' <summary>
    ''' Finds the first non-removed item that starts at or after startTime. For a time inside hour
    ''' base B, it takes B's items whose estimated start is no earlier than that time, and otherwise
    ''' the first item of any later base.
    ''' </summary>
    Public Function ReadFirstItemSequenceAfterTime(ByVal startTime As Date) As LogItemSequence Implements ILog.ReadFirstItemSequenceAfterTime
        Dim sequencebase As Integer
        Dim returncode As New LogItemSequence()
        Try
            Using dbConnection As SqlConnection = _MyriadDatabase.GetNewDbConnection(False)
                ' The outer parentheses group both time conditions, so the Removed check applies
                ' to each of them. The enum value is written into the text rather than passed as a
                ' parameter.
                Dim sql As String = "SELECT TOP 1 [Reference],[SequenceBase],[SequenceIndex] FROM " & "[" & _TableName & "] WHERE (([SequenceBase]=@SequenceBase AND [EstimatedStartDateUtc]>=@EstimatedStartDateUtc) " & " OR ([SequenceBase]>@SequenceBase)) " & " AND [ItemStatus]<>" & LogItemStatusEnum.Removed & " ORDER BY [SequenceBase],[SequenceIndex] ASC"
                sequencebase = LogItemSequence.GetSequenceBaseFromUtcDateTime(startTime)
                Using sqlComm As New SqlCommand(sql, dbConnection)
                    sqlComm.Parameters.Add("@SequenceBase", SqlDbType.Int).Value = sequencebase
                    ' The time is converted to UTC to match the EstimatedStartDateUtc column. The
                    ' base above comes from the unconverted value.
                    sqlComm.Parameters.Add("@EstimatedStartDateUtc", SqlDbType.DateTime2).Value = startTime.ToUniversalTime

                    Try
                        Using sqlReader As SqlDataReader = ExecuteReaderRetry(sqlComm, 5, 250)
                            If sqlReader.Read Then
                                Return LogItemSequence.GetFromSqlReader(sqlReader)
                            Else
                                sqlReader.Close()
                            End If
                        End Using
                    Catch ex As Exception
                        Return New LogItemSequence
                    Finally
                        dbConnection.Close()
                    End Try
                End Using
            End Using
        Catch ex As Exception
            Return New LogItemSequence
        End Try

        Return returncode

    End Function

    ''' <summary>
    ''' Returns the position strictly after startSequence, moving into later hours when needed.
    ''' Removed rows are not filtered out. At the end of the log, or on any error, the default
    ''' sequence is returned.
    ''' </summary>
    Public Function ReadNextItemSequence(ByVal startSequence As LogItemSequence) As LogItemSequence Implements ILog.ReadNextItemSequence
        Dim returncode As New LogItemSequence()
        Try
            Using dbConnection As SqlConnection = _MyriadDatabase.GetNewDbConnection(False)

                Dim sql As String = "SELECT TOP 1 Reference,SequenceBase, SequenceIndex " & " FROM [" & _TableName & "] " & " WHERE ((SequenceBase = @SequenceBase And SequenceIndex > @SequenceIndex) Or SequenceBase > @SequenceBase)" & " ORDER BY SequenceBase, SequenceIndex"
                Using sqlComm As New SqlCommand(sql, dbConnection)
                    sqlComm.Parameters.Add("@SequenceBase", SqlDbType.Int).Value = startSequence.SequenceBase
                    sqlComm.Parameters.Add("@SequenceIndex", SqlDbType.Int).Value = startSequence.SequenceIndex

                    Try
                        Using sqlReader As SqlDataReader = ExecuteReaderRetry(sqlComm, 5, 250)
                            If sqlReader.Read Then returncode = LogItemSequence.GetFromSqlReader(sqlReader)
                        End Using
                    Catch ex As Exception
                    Finally
                        dbConnection.Close()
                    End Try
                End Using
            End Using
        Catch ex As Exception
        End Try
        Return returncode
    End Function

    ''' <summary>
    ''' Forwards with no item-type filter.
    ''' </summary>
    Public Function ReadNextItemSequence(ByVal startReference As Integer) As LogItemSequence Implements ILog.ReadNextItemSequence
        Return ReadNextItemSequence(startReference, Nothing)
    End Function


    ''' <summary>
    ''' Finds the next item after the one holding startReference, optionally only items of the given
    ''' type. T2 resolves the reference to its position inside the same query. If the reference does
    ''' not exist, T2 is empty and the default sequence comes back.
    ''' </summary>
    Public Function ReadNextItemSequence(ByVal startReference As Integer, ByVal itemType As MyriadItemTypes?) As LogItemSequence
        Dim returncode As New LogItemSequence()

        Try
            Using dbConnection As SqlConnection = _MyriadDatabase.GetNewDbConnection(False)

                Dim sql As String = "SELECT TOP 1 T1.Reference,T1.SequenceBase, T1.SequenceIndex " & " FROM [" & _TableName & "]" & " AS T1, " & " (SELECT SequenceBase, SequenceIndex FROM [" & _TableName & "] WHERE Reference = @startReference) AS T2 " & " WHERE ((T1.SequenceBase = T2.SequenceBase And T1.SequenceIndex > T2.SequenceIndex) Or T1.SequenceBase > T2.SequenceBase)"
                ' The filter is added only with a value, and its parameter is added under the same
                ' condition, so the text and parameters stay in step.
                If itemType.HasValue Then sql += " AND T1.ItemType = @itemType"
                sql += " ORDER BY T1.SequenceBase, T1.SequenceIndex"

                Using sqlComm As New SqlCommand(sql, dbConnection)
                    sqlComm.Parameters.Add("@startReference", SqlDbType.Int).Value = startReference
                    If itemType.HasValue Then sqlComm.Parameters.Add("@itemType", SqlDbType.Int).Value = itemType.Value
                    Try
                        Using sqlReader As SqlDataReader = ExecuteReaderRetry(sqlComm, 5, 250)
                            If sqlReader.Read Then
                                returncode = LogItemSequence.GetFromSqlReader(sqlReader)
                            End If
                        End Using
                    Catch ex As Exception
                    Finally
                        dbConnection.Close()
                    End Try
                End Using
            End Using
        Catch ex As Exception
        End Try

        Return returncode
    End Function

    ''' <summary>
    ''' Returns the earliest position whose base is above 0, so rows with base 0 or below are never
    ''' returned. An empty table or an error gives the default sequence.
    ''' </summary>
    Public Function ReadFirstSequence() As LogItemSequence Implements ILog.ReadFirstSequence
        Dim returncode As New LogItemSequence()

        Try
            Using dbConnection As SqlConnection = _MyriadDatabase.GetNewDbConnection(False)
                Dim sql As String = "SELECT TOP 1 Reference,SequenceBase, SequenceIndex " _
                      & " FROM [" & _TableName & "] " _
                      & " WHERE SequenceBase>0" _
                      & " ORDER BY SequenceBase, SequenceIndex"

                Using sqlComm As New SqlCommand(sql, dbConnection)
                    Try
                        Using sqlReader As SqlDataReader = ExecuteReaderRetry(sqlComm, 5, 250)
                            If sqlReader.Read Then
                                returncode = LogItemSequence.GetFromSqlReader(sqlReader)
                            End If
                        End Using
                    Catch ex As Exception
                    Finally
                        dbConnection.Close()
                    End Try
                End Using
            End Using
        Catch ex As Exception
        End Try
        Return returncode
    End Function

    ''' <summary>
    ''' Returns the highest position in the table with no base filter, unlike ReadFirstSequence. An
    ''' empty table or an error gives the default sequence.
    ''' </summary>
    Public Function ReadLastSequence() As LogItemSequence Implements ILog.ReadLastSequence
        Dim returncode As New LogItemSequence()

        Try
            Using dbConnection As SqlConnection = _MyriadDatabase.GetNewDbConnection(False)
                Dim sql As String = "SELECT TOP 1 Reference,SequenceBase, SequenceIndex " _
                      & " FROM [" & _TableName & "] " _
                      & " ORDER BY SequenceBase DESC, SequenceIndex DESC"

                Using sqlComm As New SqlCommand(sql, dbConnection)
                    Try
                        Using sqlReader As SqlDataReader = ExecuteReaderRetry(sqlComm, 5, 250)
                            If sqlReader.Read Then
                                returncode = LogItemSequence.GetFromSqlReader(sqlReader)
                            End If
                        End Using
                    Catch ex As Exception
                    Finally
                        dbConnection.Close()
                    End Try
                End Using
            End Using
        Catch ex As Exception
        End Try
        Return returncode
    End Function

    ''' <summary>
    ''' Forwards with no item-type filter.
    ''' </summary>
    Public Function ReadPreviousItemSequence(ByVal startReference As Integer) As LogItemSequence Implements ILog.ReadPreviousItemSequence
        Return ReadPreviousItemSequence(startReference, Nothing)
    End Function


End Class
