' Handles history logging, location details, live read script files, split group data and two
' lazily created storage helpers for the database class. Each history overload builds a directory
' event item, stamps it with the current UTC time, attaches the database station for the given id
' (or -1 when there is none) and raises LogActionEvent, so listeners decide where the entry goes.
' Live read scripts are plain files in the FileLocations.Scripts folder, and every script method
' returns Nothing or a failed result before touching disk when FileLocations is missing. Split
' group titles are stored in database settings keyed by range number, while the groups themselves
' come from the SplitGroups table.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.Design
Imports System.Data.SqlClient
Imports System.IO
Imports System.Text
Imports System.Xml.Serialization
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadDatabaseCore6.My.Resources
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.Splits
Imports GaldeLio.MyriadDatabaseCore6.Schedule
Imports GaldeLio.MyriadPublicData.Core
Imports GaldeLio.SmoothStream6
Imports Microsoft.SqlServer.Management.Smo
Imports Quartz
Imports IntervalType = GaldeLio.MyriadCore6.Schedule.IntervalType

Partial Public Class MyriadDatabase
    Inherits MyriadDatabaseBase

#Region "Historic Log Actions"

    ''' <summary>
    ''' Raised once by every history overload with the finished event item; the overloads do not
    ''' store the entry, so a history entry is only kept if a handler is attached.
    ''' </summary>
    Public Event LogActionEvent As Action(Of MyriadDatabase, Directory6.EventItem)

    Public Overloads Sub LogStationActionToHistory(appAreaId As SecurityLogging.AppAreaIdsEnum, eventId As Integer, stationId As Integer, stationName As String, ByRef dateTime1Utc As Date, ByRef dateTime2Utc As Date, notes As String, status As DirectoryEventStatusEnum)

        ' Null notes become an empty string before trimming, so the event item never gets Nothing
        ' for its notes; the two ByRef dates are passed through unchanged.
        Dim historyItem As New Directory6.EventItem(appAreaId, eventId, stationName, dateTime1Utc, dateTime2Utc, If(notes, "").Trim, status)
        historyItem.EventDateUtc = Date.UtcNow
        historyItem.DatabaseStation = GetDirectoryEventDatabaseStation(stationId)
        RaiseEvent LogActionEvent(Me, historyItem)

    End Sub

    ''' <summary>
    ''' Passing True to Obsolete makes any call to this overload a compile error, so only the
    ''' overload taking stationId below can be used.
    ''' </summary>
    <Obsolete("Use a different overload including stationId", True)>
    Public Overloads Sub LogActionToHistory(appAreaId As SecurityLogging.AppAreaIdsEnum, eventId As Integer, stationName As String, ByRef firstReference As String, ByRef secondReference As String, ByRef notes As String, status As DirectoryEventStatusEnum)

        ' Because both references are ByRef, the caller's variables are replaced with the trimmed
        ' value, or with an empty string if they were Nothing.
        If firstReference Is Nothing Then firstReference = "" Else firstReference = firstReference.Trim
        If secondReference Is Nothing Then secondReference = "" Else secondReference = secondReference.Trim

        ' Joins the non-empty parts with ", " in the order first reference, second reference,
        ' notes; for example "A", "" and "n" give "A, n".
        Dim s As New StringBuilder
        If firstReference > "" Then
            If s.Length > 0 Then s.Append(", ")
            s.Append(firstReference)
        End If

        If secondReference > "" Then
            If s.Length > 0 Then s.Append(", ")
            s.Append(secondReference)
        End If

        If notes > "" Then
            If s.Length > 0 Then s.Append(", ")
            s.Append(notes)
        End If

        Dim historyItem As New Directory6.EventItem(appAreaId, eventId, stationName, s.ToString.Trim, status)
        historyItem.EventDateUtc = Date.UtcNow
        ' -1 is passed because this overload has no station id.
        historyItem.DatabaseStation = GetDirectoryEventDatabaseStation(-1)
        RaiseEvent LogActionEvent(Me, historyItem)

    End Sub

    ''' <summary>
    ''' Unlike the obsolete overload, the references are kept in their own fields on the item and
    ''' only the notes become the event text.
    ''' </summary>
    Public Overloads Sub LogActionToHistory(appAreaId As SecurityLogging.AppAreaIdsEnum, eventId As Integer, stationId As Integer, stationName As String, ByRef firstReference As String, ByRef secondReference As String, ByRef notes As String, status As DirectoryEventStatusEnum)

        ' The trimmed values are written back to the caller's variables through ByRef, and Nothing
        ' becomes an empty string.
        If firstReference Is Nothing Then firstReference = "" Else firstReference = firstReference.Trim
        If secondReference Is Nothing Then secondReference = "" Else secondReference = secondReference.Trim

        ' Only the notes are appended, so the builder is empty at that point and the separator is
        ' not added; the result is just the trimmed notes.
        Dim s As New StringBuilder

        If notes > "" Then
            If s.Length > 0 Then s.Append(" - ")
            s.Append(notes)
        End If

        Dim historyItem As New Directory6.EventItem(appAreaId, eventId, stationName, s.ToString.Trim, status)
        historyItem.EventDateUtc = Date.UtcNow
        historyItem.DatabaseStation = GetDirectoryEventDatabaseStation(stationId)
        historyItem.ItemReference1 = firstReference
        historyItem.ItemReference2 = secondReference
        RaiseEvent LogActionEvent(Me, historyItem)

    End Sub

    ''' <summary>
    ''' Logs an event with no station or references, using -1 for the station; the result is always
    ''' True.
    ''' </summary>
    Public Overloads Function LogActionToHistory(appAreaId As SecurityLogging.AppAreaIdsEnum, eventId As Integer, notes As String, status As DirectoryEventStatusEnum) As Boolean

        Dim historyItem As New Directory6.EventItem(appAreaId, eventId, notes, status)
        historyItem.EventDateUtc = Date.UtcNow
        historyItem.DatabaseStation = GetDirectoryEventDatabaseStation(-1)
        RaiseEvent LogActionEvent(Me, historyItem)
        Return True

    End Function

    ''' <summary>
    ''' Same as the overload above but attaches the given station; eventId, stationId and status are
    ''' ByRef yet are only read here, and the result is always True.
    ''' </summary>
    Public Overloads Function LogStationActionToHistory(appAreaId As SecurityLogging.AppAreaIdsEnum, ByRef eventId As Integer, ByRef stationId As Integer, notes As String, ByRef status As DirectoryEventStatusEnum) As Boolean

        Dim historyItem As New Directory6.EventItem(appAreaId, eventId, notes, status)
        historyItem.EventDateUtc = Date.UtcNow
        historyItem.DatabaseStation = GetDirectoryEventDatabaseStation(stationId)
        RaiseEvent LogActionEvent(Me, historyItem)
        Return True

    End Function

#End Region

#Region "Attributes"

#Region "Location Name and Network Name"
    Private _LocationId As Integer
    Public Property LocationId As Integer
        Get
            Return _LocationId
        End Get
        Set(value As Integer)
            ' Returning early on an unchanged value skips both the push to the on-air controls and
            ' the change notification.
            If _LocationId.Equals(value) Then Return
            _LocationId = value
            ' Copies the new location to the on-air control of every shared playout log, skipping
            ' logs that have no control, so the controls keep the same location as the database.
            For Each objPlayoutLog In _SharedPlayoutLogDictionary.Values
                ' set the location for each on-air control
                If objPlayoutLog.OnAirControl IsNot Nothing Then
                    objPlayoutLog.OnAirControl.LocationId = value
                End If
            Next
            NotifyPropertyChanged("LocationId")
        End Set
    End Property
#End Region


#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Builds a LocationInfo from the current row of an open reader; SafeItem supplies the given
    ''' default when a column cannot be read, so text columns without a value stay Nothing or empty.
    ''' </summary>
    Private Function FillLocationInfo(reader As SqlDataReader) As LocationInfo

        Dim locationInfo As New LocationInfo() With {
            .LocationId = SafeItem(reader, "locationId", 0),
            .LocationName = SafeItem(reader, "locationName", ""),
            .NetworkName = SafeItem(reader, "NetworkName", ""),
            .ConnectionAddressOverride = SafeItem(reader, "ConnectionAddressOverride", CType(Nothing, String)),
            .SoftwareType = CType(SafeItem(reader, "SoftwareType", 0), LocationInfo.SoftwareTypeEnum),
            .ApplicationVersion = SafeItem(reader, "ApplicationVersion", CType(Nothing, String)),
            .SmartTransferMode = SafeItem(reader, "SmartTransferMode", LocationInfo.SmartTransferModeFlags.None),
            .VisibilityFlags = SafeItem(reader, "VisibilityFlags", LocationInfo.LocationVisibilityFlags.Normal),
            .LegacyComputerId = SafeItem(reader, "LegacyComputerId", 0),
            .LastUsedUtc = SafeItem(reader, "LastUsedUtc", DateTime.MinValue),
            .LiveRoomId = SafeItem(reader, "LiveRoomID", CType(Nothing, String)),
            .LiveStudioKey = SafeItem(reader, "LiveStudioKey", CType(Nothing, String))
        }

        Try

            Dim strIps As String = SafeItem(reader, "IPAddresses", "")
            strIps = strIps.Replace("{", "").Replace("}", "")
            If strIps > "" Then
                Dim arrIPs() As String = strIps.Split(CType(",", Char))
                ' Any address that fails to parse throws; the exception is caught below, so the
                ' other location fields are still returned.
                locationInfo.IPAddresses.AddRange(arrIPs.Select(Function(i) Net.IPAddress.Parse(i)))
            End If
        Catch ex As Exception

        End Try

        ' The API keys are JSON text; a read or deserialise failure is caught so the rest of the
        ' location is still returned.
        Try
            ' deserialise the APIKeys
            Dim strApiKeysJson As String = SafeItem(reader, "APIKeys", "")
            locationInfo.APIKeys = Newtonsoft.Json.JsonConvert.DeserializeObject(Of ApiKeyInformation)(strApiKeysJson)
        Catch ex As Exception

        End Try

        ' Runs after every field is filled, including those in the guarded blocks above.
        locationInfo.UpdateHasLiveRoom()

        Return locationInfo

    End Function

#End Region

#Region "Files"

    ''' <summary>
    ''' Lists the .txt, .htm and .html files directly in the scripts folder, with the extension
    ''' check ignoring case; the header is the file name without its extension and the reference is
    ''' the full file name.
    ''' </summary>
    Public Overrides Function ReadLiveReadScripts() As List(Of LiveReadScriptInfo)

        If FileLocations Is Nothing Then Return Nothing

        Dim ret As New List(Of LiveReadScriptInfo)()

        ' An error while listing the folder is caught, so the caller gets the entries found before
        ' the error, possibly none, rather than Nothing.
        Try

            For Each f As String In Directory.EnumerateFiles(FileLocations.Scripts, "*.*", SearchOption.TopDirectoryOnly)

                Dim ext As String = Path.GetExtension(f).ToLower
                If ext = ".txt" OrElse ext = ".htm" OrElse ext = ".html" Then ret.Add(New LiveReadScriptInfo() With {
                                                                                      .Header = Path.GetFileNameWithoutExtension(f),
                                                                                      .Reference = Path.GetFileName(f)
                                                                                  })

            Next

        Catch ex As Exception

        End Try

        Return ret

    End Function

    ''' <summary>
    ''' Returns the text of one script by its file name, or Nothing if FileLocations is missing, the
    ''' file cannot be read, or the path falls outside the scripts folder.
    ''' </summary>
    Public Overrides Function ReadLiveReadScript(reference As String) As String
        If FileLocations Is Nothing Then Return Nothing
        Try
            ' Both paths are resolved to full form before comparing, so a reference such as
            ' "..\x.txt" resolves above the scripts folder and fails the prefix test.
            Dim f As String = Path.GetFullPath(Path.Combine(FileLocations.Scripts, reference))
            Dim baseFolder As String = Path.GetFullPath(If(String.IsNullOrEmpty(FileLocations.Scripts), ".", FileLocations.Scripts))
            ' The trailing separator makes the prefix test match whole folder names, so a sibling
            ' folder whose name begins with the scripts folder name does not pass.
            If Not baseFolder.EndsWith(Path.DirectorySeparatorChar.ToString()) Then baseFolder &= Path.DirectorySeparatorChar
            If Not f.StartsWith(baseFolder, StringComparison.OrdinalIgnoreCase) Then Return Nothing
            Return File.ReadAllText(f)
        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Writes the script text to a file in the scripts folder and, on success, returns the file
    ''' name without extension; on failure the result carries the exception and the message from
    ''' ReportError.
    ''' </summary>
    Public Function WriteLiveReadScript(reference As String, script As String) As StringResult

        If FileLocations Is Nothing Then Return New StringResult(Nothing, My.Resources.DatabaseResources.LiveReadScriptFileLocationCouldNotBeFoundText)

        ' The file name comes from SanitiseFilename applied to the reference rather than from the
        ' raw reference.
        Dim f As String = Path.Combine(FileLocations.Scripts, SanitiseFilename(reference, ""))
        ' ensure the reference is sanitised and no one can enter a blank header then save an existing file
        ' without overwriting it

        Try
            File.WriteAllText(f, script)
            Return New StringResult(Path.GetFileNameWithoutExtension(f))
        Catch ex As Exception
            Return New StringResult(Nothing, ex) With {.FailMessage = ReportError($"writing the Live Read Script to '{f}'", ex, True)}
        End Try

    End Function

    ''' <summary>
    ''' Deletes one script file by reference and returns a true result; a thrown exception becomes a
    ''' false result carrying the message from ReportError.
    ''' </summary>
    Public Function DeleteLiveReadScript(reference As String) As BooleanResult

        If FileLocations Is Nothing Then Return New BooleanResult(False, My.Resources.DatabaseResources.LiveReadScriptFileLocationCouldNotBeFoundText)

        Dim f As String = Path.Combine(FileLocations.Scripts, SanitiseFilename(reference, ""))
        ' ensure the reference is sanitised and no one can enter a blank header then save an existing file
        ' without overwriting it

        Try
            GeneralEx.DFSDelete(f)
            Return BooleanResult.TrueResult
        Catch ex As Exception
            Return New BooleanResult(False, ex) With {.FailMessage = ReportError($"deleting the Live Read Script '{f}'", ex, True)}
        End Try

    End Function

#End Region

#Region "Split Groups"

    Public Function ReadSplitGroupRanges() As List(Of SplitGroupRange)
        DebugEnter()

        Dim ret As New List(Of SplitGroupRange)

        ' There are always 20 ranges of 20 group ids each; range i covers ids (i - 1) * 20 + 1 to
        ' i * 20, so range 3 covers groups 41 to 60.
        For i As Integer = 1 To 20

            Dim rng As New SplitGroupRange() With {.RangeNumber = i}

            Dim intRangeStartId As Integer = ((i - 1) * 20) + 1
            Dim intRangeEndId As Integer = i * 20

            Dim strDefaultRangeTitle As String = String.Format(GeneralResources.GroupsStartToEndText, intRangeStartId.ToString(), intRangeEndId.ToString())

            ' The title is stored under a key such as "SplitRangeTitle3", with the "start to end"
            ' text as the default.
            rng.RangeTitle = DatabaseSettings($"SplitRangeTitle{i}", strDefaultRangeTitle)

            ret.Add(rng)

        Next

        DebugExit()
        Return ret
    End Function

    ''' <summary>
    ''' Saves each range title under the same key and default that ReadSplitGroupRanges uses, so
    ''' titles saved here are the ones read back; the result is always True.
    ''' </summary>
    Public Function WriteSplitGroupRanges(ranges As List(Of SplitGroupRange)) As BooleanResult
        DebugEnter()

        For Each rng In ranges

            With rng

                Dim intRangeStartId As Integer = ((.RangeNumber - 1) * 20) + 1
                Dim intRangeEndId As Integer = .RangeNumber * 20

                Dim strDefaultRangeTitle As String = String.Format(GeneralResources.GroupsStartToEndText, intRangeStartId.ToString(), intRangeEndId.ToString())

                DatabaseSettings($"SplitRangeTitle{rng.RangeNumber}", strDefaultRangeTitle) = rng.RangeTitle

            End With

        Next

        DebugExit()
        Return New BooleanResult(True)
    End Function

    ''' <summary>
    ''' Reads all split groups with a GroupId above zero ordered by GroupId, limited to one station
    ''' when stationId is given; silentMode is passed on to ReportError.
    ''' </summary>
    Public Function ReadSplitGroups(stationId As Integer?, silentMode As Boolean) As List(Of SplitGroup)

        Try

            Using conn As SqlConnection = GetNewDbConnection(False)

                Try

                    Dim ret As New List(Of SplitGroup)
                    Dim strSql As New System.Text.StringBuilder("SELECT * FROM SplitGroups WHERE GroupId>0 ")
                    ' The station filter is added to the SQL only when an id is given, and its
                    ' value goes in as a parameter rather than into the SQL text.
                    If stationId IsNot Nothing Then strSql.Append(" AND StationId=@stationId")
                    strSql.Append(" ORDER BY GroupId ASC")

                    Using cmd As New SqlCommand(strSql.ToString, conn)

                        If stationId IsNot Nothing Then cmd.Parameters.AddWithValue("@stationId", stationId.Value)

                        Try

                            Using reader As SqlDataReader = cmd.ExecuteReader()

                                While reader.Read

                                    ' Lengths are stored as seconds; a value that cannot be read
                                    ' defaults to -1, which becomes a negative one-second
                                    ' TimeSpan.
                                    Dim grp As New SplitGroup() With {
                                        .GroupId = SafeItem(reader, "GroupId", 0),
                                        .GroupTitle = SafeItem(reader, "GroupTitle", ""),
                                        .IsSweeper = SafeItem(reader, "IsSweeper", False),
                                        .MediaId = SafeItem(reader, "MediaId", 0),
                                        .PriorityLength = TimeSpan.FromSeconds(SafeItem(reader, "PriorityLength", -1.0R)),
                                        .ShortestLength = TimeSpan.FromSeconds(SafeItem(reader, "ShortestLength", -1.0R)),
                                        .LongestLength = TimeSpan.FromSeconds(SafeItem(reader, "LongestLength", -1.0R))
                                    }

                                    ret.Add(grp)

                                End While

                            End Using

                        Catch ex As Exception
                            ' A failure while reading rows is reported and the rows read so far
                            ' are returned; failures creating the command or opening the
                            ' connection return Nothing instead.
                            ReportError(My.Resources.DatabaseResources.ReadingSplitGroupsFromDatabaseText, ex, silentMode)

                        End Try

                        Return ret

                    End Using

                Catch ex As Exception
                    ReportError(My.Resources.DatabaseResources.CreatingSqlCommandToReadSplitGroupsFromDatabaseText, ex, silentMode)
                    Return Nothing

                End Try
            End Using
        Catch ex As Exception
            ReportError(My.Resources.DatabaseResources.OpeningConnectionToDatabaseToReadSplitGroupsText, ex, silentMode, False)
            Return Nothing

        End Try

    End Function

#End Region

#Region "Credentials Storage"
    Private _CredentialsStorage As Credentials.CredentialsStorage
    Public Property CredentialsStorage As Credentials.CredentialsStorage
        Get
            ' Created on first access with this database as its owner; lazy creation does not
            ' raise a change notification, and only the private setter does.
            If _CredentialsStorage Is Nothing Then _CredentialsStorage = New Credentials.CredentialsStorage(Me)
            Return _CredentialsStorage
        End Get
        Private Set(value As Credentials.CredentialsStorage)
            If _CredentialsStorage IsNot Nothing AndAlso _CredentialsStorage.Equals(value) Then Return
            _CredentialsStorage = value
            NotifyPropertyChanged("CredentialsStorage")
        End Set
    End Property
#End Region

#Region "Schedule"
    Private _ScheduleStorage As Storage
    Public Property ScheduleStorage As Storage
        Get
            ' Created on first access, as with CredentialsStorage, and later reads return the same
            ' instance.
            If _ScheduleStorage Is Nothing Then _ScheduleStorage = New Storage(Me)
            Return _ScheduleStorage
        End Get
        Private Set(value As Storage)
            If _ScheduleStorage IsNot Nothing AndAlso _ScheduleStorage.Equals(value) Then Return
            _ScheduleStorage = value
            NotifyPropertyChanged("ScheduleStorage")
        End Set
    End Property
#End Region

End Class
