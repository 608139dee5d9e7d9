' Keeps the Locations and SplitGroups tables in step with the running application: it rewrites
' edited location rows, registers this machine as a location, and reads split groups. Each method
' opens its own connection through GetNewDbConnectionAsync and disposes it before returning, so no
' connection or transaction is shared between calls or between rows. UpdateLocationsAsync and
' ReadSplitGroupsAsync report failures through ReportError and return False or Nothing.
' RegisterLocationAsync reports nothing itself and instead returns the exception inside an
' IntegerResult.
Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.Text
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6.Library
Imports GaldeLio.MyriadCore6.Music
Imports GaldeLio.MyriadCore6.Playlists
Imports GaldeLio.MyriadCore6.Production
Imports GaldeLio.MyriadCore6.Splits
Imports GaldeLio.MyriadCore6.Stats
Imports GaldeLio.MyriadCore6.Tasks
Imports GaldeLio.MyriadCore6.Terminals
Imports GaldeLio.MyriadMediaEngineCore6.Media
Imports GaldeLio.MyriadCore6.Library.AuditionPlaylist

Partial Public Class MyriadDatabase
    Inherits MyriadDatabaseBase

#Region " Locations "

    ''' <summary>
    ''' Update locations in database that match on location id.
    ''' </summary>
    ''' <returns>True if task completes successfully.</returns>
    Public Async Function UpdateLocationsAsync(ByVal locations As List(Of LocationInfo),
                                               ByVal silentMode As Boolean) As Task(Of Boolean)
        Const methodName As String = NameOf(UpdateLocationsAsync)
        Const moduleName As String = NameOf(MyriadDatabase)
#Region "Enter"
        ' Each return path below calls ExitMethod first, so the EnterMethod here stays paired; any
        ' new early return must do the same.
        EnterMethod(moduleName, methodName)
        ' Only a Nothing list is refused. An empty list still opens a connection, runs no update
        ' and returns True.
        If locations Is Nothing Then
            ExitMethod("No location specified")
            Return False
        End If
#End Region

        Try
            Using connection = Await GetNewDbConnectionAsync(False)
                ' One command is built once and reused for every location, with only the parameter
                ' values changing per row. An id that matches no row updates zero rows without
                ' raising an error, because the row count is ignored.
                Using update As New SqlCommand("UPDATE Locations SET LocationName=@LocationName," & "ConnectionAddressOverride=@ConnectionAddressOverride," & "SmartTransferMode=@SmartTransferMode," & "VisibilityFlags=@VisibilityFlags," & "LiveRoomID=@LiveRoomId," & "LiveStudioKey=@LiveStudioKey " & "WHERE LocationId=@LocationId", connection)
                    update.Parameters.Add("@LocationId", SqlDbType.Int)
                    update.Parameters.Add("@LocationName", SqlDbType.NVarChar)
                    update.Parameters.Add("@ConnectionAddressOverride", SqlDbType.NVarChar)
                    update.Parameters.Add("@SmartTransferMode", SqlDbType.Int)
                    update.Parameters.Add("@VisibilityFlags", SqlDbType.Int)
                    update.Parameters.Add("@LiveRoomId", SqlDbType.NVarChar)
                    update.Parameters.Add("@LiveStudioKey", SqlDbType.NVarChar)
                    Dim location As LocationInfo = Nothing
                    For Each location In locations

                        Trace($"locationId: {location.LocationId}, name '{location.LocationName}'",
                         DebugMode.Trace)

                        update.Parameters("@LocationId").Value = location.LocationId
                        update.Parameters("@LocationName").Value = location.LocationName
                        ' Blank or whitespace-only text is stored as NULL rather than as an empty
                        ' string. The DirectCast to Object gives both branches of If a common
                        ' type, since String and DBNull share no other.
                        update.Parameters("@ConnectionAddressOverride").Value = If(
                         Not String.IsNullOrWhiteSpace(location.ConnectionAddressOverride),
                         DirectCast(location.ConnectionAddressOverride, Object), DBNull.Value)
                        update.Parameters("@SmartTransferMode").Value = location.SmartTransferMode
                        update.Parameters("@VisibilityFlags").Value = location.VisibilityFlags
                        update.Parameters("@LiveRoomId").Value = If(
                         Not String.IsNullOrWhiteSpace(location.LiveRoomId),
                         DirectCast(location.LiveRoomId, Object), DBNull.Value)
                        update.Parameters("@LiveStudioKey").Value = If(
                         Not String.IsNullOrWhiteSpace(location.LiveStudioKey),
                         DirectCast(location.LiveStudioKey, Object), DBNull.Value)
                        ' The first failing row stops the loop and returns False. Rows already
                        ' updated stay changed, because no transaction wraps the loop.
                        Try
                            Await update.ExecuteNonQueryAsync
                        Catch ex As Exception
                            ReportError(My.Resources.DatabaseResources.UpdatingLocationInformationInDatabaseForLocationIdText & CStr(location.LocationId),
                             ex, silentMode)
                            ExitMethod()
                            Return False
                        End Try
                    Next

                End Using

#Region "Exit"
                ExitMethod()
#End Region
                Return True
            End Using
        Catch ex As Exception
            ' Reached when opening the connection or preparing the command throws. Per-row
            ' failures are caught and returned inside the loop.
            ReportError(My.Resources.DatabaseResources.OpeningConnectionToDatabaseToUpdateForComputersLocationInformationText,
                     ex, silentMode, False)
            ExitMethod("Failed to open connection")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Finds the location of this machine and software type, or adds it under the default name,
    ''' and stamps its version, addresses and last use. Gives the location's id.
    ''' </summary>
    Public Async Function RegisterLocationAsync(params As RegisterLocationParams) As Task(Of IntegerResult)
        Try
            Using connection = Await GetNewDbConnectionAsync(False)
                Dim locationId As Integer = 0
                ' If several rows share a machine name and software type, TOP 1 with ORDER BY
                ' LocationId always picks the lowest id. Registration therefore stays stable even
                ' with duplicate rows.
                Using find As New SqlCommand("SELECT TOP 1 LocationId FROM Locations WHERE NetworkName=@NetworkName AND SoftwareType=@SoftwareType ORDER BY LocationId", connection)
                    find.Parameters.Add("@NetworkName", SqlDbType.NVarChar).Value = params.MachineName
                    find.Parameters.Add("@SoftwareType", SqlDbType.Int).Value = params.SoftwareType
                    Dim found = Await find.ExecuteScalarAsync
                    ' locationId stays 0 when no row is found, so 0 is used as the "not registered
                    ' yet" signal. This relies on real ids being greater than 0.
                    If found IsNot Nothing AndAlso Not IsDBNull(found) Then locationId = CInt(found)
                End Using
                ' A non-empty list becomes brace-wrapped comma-joined text, for example items a
                ' and b give "{a,b}". A Nothing list makes ?.Any yield Nothing, which If treats as
                ' False, so Nothing and an empty list both give DBNull.
                Dim ips As Object = If(params.OverrideIPAddresses?.Any, "{" & String.Join(",", params.OverrideIPAddresses) & "}", DirectCast(DBNull.Value, Object))
                ' The update keeps the stored IPAddresses when @IPAddresses is NULL, through
                ' ISNULL, while the insert stores the NULL as given. Both batches end with a
                ' SELECT of the id, so the single ExecuteScalarAsync returns the location id in
                ' either branch.
                Dim sql = If(locationId > 0,
                    "UPDATE Locations SET ApplicationVersion=@ApplicationVersion, LastUsedUtc=@LastUsedUtc, IPAddresses=ISNULL(@IPAddresses, IPAddresses) WHERE LocationId=@LocationId; SELECT @LocationId",
                    "INSERT INTO Locations (LocationName, NetworkName, SoftwareType, ApplicationVersion, LastUsedUtc, IPAddresses) VALUES (@LocationName, @NetworkName, @SoftwareType, @ApplicationVersion, @LastUsedUtc, @IPAddresses); SELECT CAST(SCOPE_IDENTITY() AS int)")
                Using write As New SqlCommand(sql, connection)
                    ' Every parameter is added whichever statement was chosen. The statement
                    ' simply ignores the ones it does not reference, such as @LocationName on the
                    ' update.
                    write.Parameters.Add("@LocationId", SqlDbType.Int).Value = locationId
                    ' Used only when inserting: a blank default name falls back to the machine
                    ' name, so a new row never gets an empty name.
                    write.Parameters.Add("@LocationName", SqlDbType.NVarChar).Value = If(String.IsNullOrWhiteSpace(params.DefaultLocationName), params.MachineName, params.DefaultLocationName)
                    write.Parameters.Add("@NetworkName", SqlDbType.NVarChar).Value = params.MachineName
                    write.Parameters.Add("@SoftwareType", SqlDbType.Int).Value = params.SoftwareType
                    write.Parameters.Add("@ApplicationVersion", SqlDbType.NVarChar).Value = If(params.AppVersionString, "")
                    ' The last-use time is this process's UTC clock, not the database server's.
                    write.Parameters.Add("@LastUsedUtc", SqlDbType.DateTime).Value = DateTime.UtcNow
                    write.Parameters.Add("@IPAddresses", SqlDbType.NVarChar).Value = ips
                    Return New IntegerResult(CInt(Await write.ExecuteScalarAsync))
                End Using
            End Using
        Catch ex As Exception
            ' Any failure, including a failed connection, comes back as an IntegerResult carrying
            ' the exception. It is not sent to ReportError.
            Return New IntegerResult(ex)
        End Try
    End Function

#End Region

#Region " SplitGroup "

    ''' <summary>
    ''' Reads the <see cref="SplitGroup">splitgroups</see> from the database
    ''' </summary>
    Public Async Function ReadSplitGroupsAsync(ByVal stationId As Integer?,
                                               ByVal silentMode As Boolean) _
    As Task(Of List(Of SplitGroup))

        Try
            Using connection = Await GetNewDbConnectionAsync(False)

                Dim ret As New List(Of SplitGroup)
                Try
                    ' The condition GroupId>0 always excludes rows with an id of 0 or below. It
                    ' also lets the optional station filter be appended with a plain AND.
                    Dim sql As New StringBuilder(
                     "SELECT * FROM SplitGroups WHERE GroupId>0 ")

                    ' With no station id, split groups for all stations are returned; the
                    ' parameter is added only when the filter clause is.
                    If stationId.HasValue Then sql.Append(" AND StationId=@stationId")
                    sql.Append(" ORDER BY GroupId ASC")

                    Using command As New SqlCommand(sql.ToString, connection)

                        If stationId.HasValue Then _
                            command.Parameters.AddWithValue("@stationId", stationId.Value)

                        Try
                            Using reader = Await command.ExecuteReaderAsync()

                                While Await reader.ReadAsync()

                                    ' SafeItem supplies the given default when a value is absent.
                                    ' The three length fields default to -1 seconds, so a missing
                                    ' length arrives as a negative TimeSpan rather than zero.
                                    Dim splitGroup As SplitGroup = New SplitGroup With {
                                        .GroupId = DatabaseMethods.SafeItem(reader, "GroupId", 0),
                                        .GroupTitle = DatabaseMethods.SafeItem(reader, "GroupTitle", ""),
                                        .IsSweeper = DatabaseMethods.SafeItem(reader, "IsSweeper", False),
                                        .MediaId = DatabaseMethods.SafeItem(reader, "MediaId", 0),
                                        .PriorityLength =
                                         TimeSpan.FromSeconds(
                                          DatabaseMethods.SafeItem(reader, "PriorityLength", -1.0)),
                                        .ShortestLength =
                                         TimeSpan.FromSeconds(
                                          DatabaseMethods.SafeItem(reader, "ShortestLength", -1.0)),
                                        .LongestLength =
                                         TimeSpan.FromSeconds(
                                          DatabaseMethods.SafeItem(reader, "LongestLength", -1.0))
                                     }

                                    ret.Add(splitGroup)
                                End While
                            End Using
                        Catch ex As Exception
                            ' A read failure is reported but the method still returns ret, which
                            ' may hold only the rows read before the error. Callers therefore
                            ' cannot tell a partial list from a complete one.
                            ReportError(My.Resources.DatabaseResources.ReadingSplitGroupsFromDatabaseText, ex, silentMode)

                        End Try
                    End Using
                Catch ex As Exception
                    ReportError(My.Resources.DatabaseResources.CreatingSqlCommandToReadSplitGroupsFromDatabaseText,
                                ex, silentMode)
                    ' Nothing, as opposed to an empty list, signals that the command could not be
                    ' built or the connection could not be opened.
                    Return Nothing
                End Try

                Return ret
            End Using
        Catch ex As Exception
            ReportError(My.Resources.DatabaseResources.OpeningConnectionToDatabaseToReadSplitGroupsText, ex,
                        silentMode, False)
            Return Nothing
        End Try
    End Function

#End Region

End Class
