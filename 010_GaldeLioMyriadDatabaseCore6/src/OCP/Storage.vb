' Stores OCP configuration in SQL Server: per-station OCP settings JSON and the OCP location id
' live on the Stations table, while each output is a row in OcpOutputs holding its settings as
' JSON. Every public method opens its own connection from the MyriadDatabase held by the instance,
' except the internal station-settings writer, which uses the connection it is given. Commands go
' through the DatabaseMethods retry helpers with the same (5, 250) arguments throughout. Output
' writes insert or update depending on the settings' DBReference, and output reads rebuild typed
' settings through OcpShared. The location, station-settings-write and output-list methods catch
' errors and return result objects or False; the other methods let exceptions reach the caller.
Imports System.Data.SqlClient
Imports System.Text
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.OCP.Outputs
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq


Namespace OCP
    Public Class Storage

        ''' <summary>
        ''' Optional inputs for WriteOutputSettingsAsync: a null Guid is replaced with a new one and
        ''' a null date with the current UTC time. Both are only written to the row on insert, apart
        ''' from the date, which updates also set.
        ''' </summary>
        Public Class WriteOcpOutputParams
            Public Guid As Guid?
            Public LastModifiedDateUtc As Date?
        End Class

        ''' <summary>
        ''' Assigned by the constructor and the property setter; several read methods use it
        ''' directly instead of going through the property.
        ''' </summary>
        Private _MyriadDatabase As MyriadDatabase
        Public Sub New(database As MyriadDatabase)
            _MyriadDatabase = database
        End Sub
        Public Property MyriadDatabase As MyriadDatabase
            Set(value As MyriadDatabase)
                ' An instance equal to the current one keeps the existing reference; any other
                ' value, including Nothing, replaces it.
                If _MyriadDatabase Is Nothing OrElse Not _MyriadDatabase.Equals(value) Then
                    _MyriadDatabase = value
                End If
            End Set
            Get
                Return _MyriadDatabase
            End Get
        End Property


        ''' <summary>
        ''' TypeNameHandling.All lets "$type" entries in the JSON choose the concrete class, so T
        ''' can be a base type. A null JObject yields the default of T.
        ''' </summary>
        Private Function GetSettingsFromJObject(Of T)(jObj As JObject) As T
            If jObj Is Nothing Then Return Nothing

            Dim serializer As New JsonSerializer
            serializer.TypeNameHandling = TypeNameHandling.All

            Dim reader As New JTokenReader(jObj)
            Return serializer.Deserialize(Of T)(reader)
        End Function


        ''' <summary>
        ''' Result shape of ReadOCPLocationAsync; one instance per station, filled from the joined
        ''' Stations and Locations columns.
        ''' </summary>
        Public Class OCPLocationInformation
            Public Sub New()

            End Sub

            Public Property OCPLocationId As Integer
            Public Property LocationName As String = Nothing
            Public Property LocationNetworkName As String = Nothing
            Public Property LocationSoftwareType As LocationInfo.SoftwareTypeEnum
            Public Overrides Function ToString() As String
                ' For example, id 3, name Studio and network name NET give 3:"Studio" (NET).
                Return $"{OCPLocationId}:""{LocationName}"" ({LocationNetworkName})"
            End Function
        End Class


        ''' <summary>
        ''' Accepts either a JObject or an instance whose immediate base class is
        ''' OcpOutputSettingsBase, and returns the row's Reference, which is the settings'
        ''' DBReference. settingsObj must not be null because its type is read first.
        ''' </summary>
        Public Async Function WriteOutputSettingsAsync(stationId As Integer, outputType As OutputTypeEnum, settingsObj As Object, params As WriteOcpOutputParams) As Task(Of Integer)
            Dim settingsType As Type = settingsObj.GetType()
            If params Is Nothing Then
                params = New WriteOcpOutputParams
            End If

            Using cn As SqlConnection = Await MyriadDatabase.GetNewDbConnectionAsync(False)
                Using cmd As New SqlCommand With {.Connection = cn}
                    Dim settings As OcpOutputSettingsBase = Nothing
                    ' The JObject's own compact text is what gets stored; it is converted to
                    ' OcpOutputSettingsBase only to read DBReference and to receive the new
                    ' reference after an insert.
                    If settingsType Is GetType(JObject) Then
                        Dim jObj As JObject = CType(settingsObj, JObject)
                        settings = jObj.ToObject(Of OcpOutputSettingsBase)()
                        cmd.Parameters.AddWithValue("@Settings", jObj.ToString(Formatting.None))
                    ElseIf settingsType.BaseType Is GetType(OcpOutputSettingsBase) Then
                        settings = CType(settingsObj, OcpOutputSettingsBase)
                        cmd.Parameters.AddWithValue("@Settings", JsonConvert.SerializeObject(settings, Formatting.None))
                    End If

                    Dim lastModifiedDateUtc As Date = Date.UtcNow
                    ' A date supplied by the caller wins over the current time, which lets a
                    ' caller keep a timestamp taken elsewhere.
                    If If(params IsNot Nothing, params.LastModifiedDateUtc.HasValue, False) Then
                        lastModifiedDateUtc = params.LastModifiedDateUtc.Value
                    End If
                    ' The new Guid is written back into the caller's params object, so reusing
                    ' that object for another insert reuses the same Guid.
                    If Not params.Guid.HasValue Then
                        params.Guid = Guid.NewGuid()
                    End If

                    ' A DBReference of 0 marks settings that have no row yet, so they are
                    ' inserted; any other value updates the row with that Reference.
                    If settings.DBReference = 0 Then
                        ' OutputIndex is one more than the highest index for the same station and
                        ' output type, or 1 when there is none; for example, existing indexes 1
                        ' and 3 give 4. SCOPE_IDENTITY returns the identity of the inserted row.
                        cmd.CommandText = "INSERT INTO [OcpOutputs] " & vbCrLf &
                            "([StationId],[OutputType],[OutputIndex],[Settings],[Guid],[LastModifiedDateUtc])" & vbCrLf &
                            "VALUES " & vbCrLf &
                            "(@StationId,@OutputType, ISNULL((SELECT MAX(OutputIndex) + 1 FROM [OcpOutputs] WHERE [OutputType] = @OutputType AND [StationId] = @StationId), 1), @Settings,@Guid,@LastModifiedDateUtc); SELECT SCOPE_IDENTITY()"
                        cmd.Parameters.AddWithValue("@StationId", stationId)
                        cmd.Parameters.AddWithValue("@OutputType", outputType)
                        cmd.Parameters.AddWithValue("@Guid", params.Guid.Value)
                        cmd.Parameters.AddWithValue("@LastModifiedDateUtc", lastModifiedDateUtc)
                        ' The Settings text was produced before this assignment, so the stored
                        ' JSON still carries the reference value it had when serialized.
                        settings.DBReference = CInt(Await DatabaseMethods.ExecuteScalarRetryAsync(cmd, 5, 250))
                    Else
                        ' Only Settings and LastModifiedDateUtc change; StationId, OutputType,
                        ' OutputIndex and Guid keep their inserted values, so stationId,
                        ' outputType and the Guid are ignored here.
                        cmd.CommandText = "UPDATE [OcpOutputs] SET [Settings]=@Settings, [LastModifiedDateUtc]=@LastModifiedDateUtc WHERE [Reference] = @Reference"
                        cmd.Parameters.AddWithValue("@Reference", settings.DBReference)
                        cmd.Parameters.AddWithValue("@LastModifiedDateUtc", lastModifiedDateUtc)
                        Await DatabaseMethods.ExecuteNonQueryRetryAsync(cmd, 5, 250)
                    End If

                    Return settings.DBReference
                End Using
            End Using
        End Function


        ''' <summary>
        ''' Removes one output row by its Reference; a reference with no row affects nothing, and
        ''' errors reach the caller.
        ''' </summary>
        Public Async Function DeleteOutputAsync(reference As Integer) As Task
            Using cn As SqlConnection = Await MyriadDatabase.GetNewDbConnectionAsync(False)
                Using cmd As New SqlCommand("DELETE FROM [OcpOutputs] WHERE [Reference] = @Reference", cn)
                    cmd.Parameters.AddWithValue("@Reference", reference)
                    Await DatabaseMethods.ExecuteNonQueryRetryAsync(cmd, 5, 250)
                End Using
            End Using
        End Function


        ''' <summary>
        ''' The LEFT OUTER JOIN keeps the station row even without a matching location, so missing
        ''' location columns fall back to the SafeItem defaults: id 0, null name and network name,
        ''' and Playout. Connection failures are caught by the outer handler and command or read
        ''' failures by the inner one, each returning a failed result with a reported message.
        ''' </summary>
        Public Async Function ReadOCPLocationAsync(stationId As Integer) As Task(Of ObjectResult(Of OCPLocationInformation))
            ___BRDebug.EnterMethod(DebugMode.Detailed, String.Format("stationId: {0}", stationId))
            Try
                Using cn As SqlConnection = Await MyriadDatabase.GetNewDbConnectionAsync(False)
                    Dim sql As New StringBuilder("SELECT Stations.OCPLocationId, Locations.LocationName, Locations.NetworkName as LocationNetworkName,Locations.SoftwareType as LocationSoftwareType")
                    sql.AppendLine(" FROM Stations LEFT OUTER JOIN Locations ON Stations.OCPLocationId = Locations.LocationID")
                    sql.AppendLine(" WHERE StationId=@stationId")
                    Using cmd As New SqlCommand(sql.ToString(), cn)
                        cmd.Parameters.AddWithValue("@stationId", stationId)
                        Try
                            ' Returned unchanged when no station row exists, so an unknown station
                            ' yields a successful result holding a default instance.
                            Dim locationInformation As New OCPLocationInformation
                            Using reader As SqlDataReader = Await DatabaseMethods.ExecuteReaderRetryAsync(cmd, 5, 250)
                                ' The query filters on one StationId, so only the first row is
                                ' read.
                                If Await reader.ReadAsync() Then
                                    locationInformation = New OCPLocationInformation With {
                                        .OCPLocationId = DatabaseMethods.SafeItem(Of Integer)(reader, "OCPLocationId", 0),
                                        .LocationName = DatabaseMethods.SafeItem(reader, "LocationName", DirectCast(Nothing, String)),
                                        .LocationNetworkName = DatabaseMethods.SafeItem(reader, "LocationNetworkName", DirectCast(Nothing, String)),
                                        .LocationSoftwareType = DatabaseMethods.SafeItem(Of LocationInfo.SoftwareTypeEnum)(reader, "LocationSoftwareType", LocationInfo.SoftwareTypeEnum.Playout)
                                    }
                                    ___BRDebug.Append(String.Format(My.Resources.OCPResources.FoundOcpLocationId0Text, locationInformation.OCPLocationId), DebugMode.Detailed, DebugIndent.None)
                                End If
                            End Using
                            ___BRDebug.ExitMethod("Success")
                            Return New ObjectResult(Of OCPLocationInformation)(locationInformation)
                        Catch ex As Exception
                            Dim message As String = ___BRDebug.ReportError(String.Format(My.Resources.OCPResources.ReadingOcpLocationForStationId0FromDatabaseText, stationId), ex, True)
                            ___BRDebug.ExitMethod("Failed to open connection")
                            Return New ObjectResult(Of OCPLocationInformation)(message, ex)
                        End Try
                    End Using
                End Using
            Catch ex As Exception
                Dim message As String = ___BRDebug.ReportError(String.Format("opening a connection to the database to read the OCP location for Station ID {0}", stationId), ex, True, False)
                ___BRDebug.ExitMethod("Failed to open connection")
                Return New ObjectResult(Of OCPLocationInformation)(message, ex)
            End Try
        End Function


        ''' <summary>
        ''' Succeeds only when the UPDATE changes at least one row; an unknown stationId updates
        ''' nothing and returns False with a fail message. The three nested handlers separate
        ''' failures in opening the connection, creating the command and running it.
        ''' </summary>
        Public Async Function WriteOCPLocationAsync(stationId As Integer, locationId As Integer) As Task(Of BooleanResult)
            ___BRDebug.EnterMethod(DebugMode.Detailed, String.Format("stationId: {0}, locationId: {1}", stationId, locationId))
            Try
                Using cn As SqlConnection = Await MyriadDatabase.GetNewDbConnectionAsync(False)
                    Try
                        Using cmd As New SqlCommand("UPDATE Stations SET OCPLocationId=@OCPLocationId WHERE StationId=@StationId", cn)
                            cmd.Parameters.AddWithValue("@StationId", stationId)
                            cmd.Parameters.AddWithValue("@OCPLocationId", locationId)
                            Try
                                ' The returned value is the affected row count; zero falls through
                                ' to the not-written branch below.
                                If Await DatabaseMethods.ExecuteNonQueryRetryAsync(cmd, 5, 250) > 0 Then
                                    ___BRDebug.ExitMethod("Success")
                                    Return BooleanResult.TrueResult()
                                End If
                                Dim failMessage As String = ___BRDebug.ReportError(My.Resources.OCPResources.SettingOcpLocationText, My.Resources.OCPResources.OcpLocationInformationWasNotWrittenToDatabaseText, True)
                                ___BRDebug.ExitMethod("Not written to the DB")
                                Return New BooleanResult(False) With {.FailMessage = failMessage}
                            Catch ex As Exception
                                Dim failMessage As String = ___BRDebug.ReportError(String.Format(My.Resources.OCPResources.UpdatingOcpLocationInformationInDatabaseForStationId0Text, stationId), ex, True)
                                ___BRDebug.ExitMethod()
                                Return New BooleanResult(ex) With {.FailMessage = failMessage}
                            End Try
                        End Using
                    Catch ex As Exception
                        Dim failMessage As String = ___BRDebug.ReportError(String.Format("writing the new OCP location for Station ID {0} to the database", stationId), ex, True)
                        ___BRDebug.ExitMethod("Failed to open command")
                        Return New BooleanResult(ex) With {.FailMessage = failMessage}
                    End Try
                End Using
            Catch ex As Exception
                Dim failMessage As String = ___BRDebug.ReportError(String.Format("opening a connection to the database to write the new OCP location for Station ID {0}", stationId), ex, True, False)
                ___BRDebug.ExitMethod("Failed to open connection")
                Return New BooleanResult(ex) With {.FailMessage = failMessage}
            End Try
        End Function


        ''' <summary>
        ''' Returns stored settings when the column holds JSON; a missing station row or an empty or
        ''' null column yields new settings whose StationReference is built from the id, for example
        ''' 12 gives "StationId12". Database and JSON errors reach the caller.
        ''' </summary>
        Public Async Function ReadStationSettingsAsync(stationId As Integer) As Task(Of OCPStationSettings)
            Dim settings As OCPStationSettings = Nothing
            Using cn As SqlConnection = Await _MyriadDatabase.GetNewDbConnectionAsync(False)
                Using cmd As New SqlCommand("SELECT [OcpSettings] FROM [Stations] WHERE [StationId] = @ID", cn)
                    cmd.Parameters.AddWithValue("@ID", stationId)
                    Using reader As SqlDataReader = Await DatabaseMethods.ExecuteReaderRetryAsync(cmd, 5, 250)
                        If Await reader.ReadAsync() Then
                            Dim json As String = DatabaseMethods.SafeItem(reader, "OcpSettings", "")
                            ' This string comparison is true for any non-empty text.
                            If json > "" Then
                                settings = JsonConvert.DeserializeObject(Of OCPStationSettings)(json)
                            End If
                        End If
                        If settings Is Nothing Then
                            settings = New OCPStationSettings With {.StationReference = String.Format("StationId{0}", stationId)}
                        End If
                    End Using
                End Using
            End Using
            Return settings
        End Function


        ''' <summary>
        ''' Only negative ids are rejected, so 0 passes the check. The connection is opened
        ''' synchronously, and its failure is reported using silentMode and turned into False.
        ''' </summary>
        Public Async Function WriteStationSettingsAsync(stationId As Integer, settings As OCPStationSettings, silentMode As Boolean) As Task(Of Boolean)
            ___BRDebug.EnterMethod()
            If stationId < 0 Then
                ___BRDebug.ExitMethod("no Station Id supplied")
                Return False
            End If
            If settings Is Nothing Then
                ___BRDebug.ExitMethod("no Station Settings supplied")
                Return False
            End If

            Try
                Using cn As SqlConnection = MyriadDatabase.GetNewDbConnection(False)
                    ' The write itself, and its own error handling, happen in
                    ' WriteStationSettingsInternalAsync with this connection.
                    Dim result As Boolean = Await WriteStationSettingsInternalAsync(cn, stationId, settings, silentMode)
                    ___BRDebug.ExitMethod("result: " & result.ToString())
                    Return result
                End Using
            Catch ex As Exception
                ___BRDebug.ReportError(String.Format(My.Resources.OCPResources.GettingDatabaseConnectionToWriteSettingsForStationId0Text, stationId), ex, silentMode, False)
                ___BRDebug.ExitMethod("failed")
                Return False
            End Try
        End Function


        ''' <summary>
        ''' Works on a connection the caller opened and still owns; it is not disposed here, so the
        ''' caller can run other commands on it. Any error is reported using silentMode and returns
        ''' False; success does not depend on a row being found.
        ''' </summary>
        Public Async Function WriteStationSettingsInternalAsync(cn As SqlConnection, stationId As Integer, settings As OCPStationSettings, silentMode As Boolean) As Task(Of Boolean)
            ___BRDebug.Append(String.Format("Trying to update settings for Station Id '{0}'", stationId), DebugMode.Detailed, DebugIndent.None)
            Try
                Dim sql As String = "UPDATE [dbo].[Stations] SET [OcpSettings] = @Settings WHERE [StationId] = @ID"
                Using cmd As New SqlCommand(sql, cn)
                    cmd.Parameters.AddWithValue("@ID", stationId)
                    ' The whole settings object is serialized with default Json.NET settings and
                    ' sent with an explicit NVarChar type.
                    cmd.Parameters.Add("@Settings", SqlDbType.NVarChar).Value = JsonConvert.SerializeObject(settings)
                    Await DatabaseMethods.ExecuteNonQueryRetryAsync(cmd, 5, 250)
                End Using
                Return True
            Catch ex As Exception
                ___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.SavingSettingsForOcpStationId0ToDatabaseText, ModGeneral.ToInvariantString(stationId)), ex, silentMode)
                Return False
            Finally
                ___BRDebug.ExitMethod2(DebugMode.Detailed, "")
            End Try
        End Function


        ''' <summary>
        ''' Builds one OCPOutputInfo per output of the station, ordered by output type and then
        ''' index. Any failure, including one partway through the rows, discards the partial list
        ''' and returns a failed result carrying the reported message.
        ''' </summary>
        Public Async Function ReadOutputInfosAsync(stationId As Integer) As Task(Of ObjectResult(Of List(Of OCPOutputInfo)))
            Try
                Dim outputInfos As New List(Of OCPOutputInfo)
                Using cn As SqlConnection = Await _MyriadDatabase.GetNewDbConnectionAsync(False)
                    Using cmd As New SqlCommand("SELECT [Reference],[Guid],[OutputType],[OutputIndex],[Settings],[LastModifiedDateUtc] FROM [OcpOutputs] WHERE [StationId] = @ID ORDER BY [OutputType],[OutputIndex]", cn)
                        cmd.Parameters.AddWithValue("@ID", stationId)
                        Using reader As SqlDataReader = Await DatabaseMethods.ExecuteReaderRetryAsync(cmd, 5, 250)
                            While Await reader.ReadAsync()
                                Dim info As New OCPOutputInfo
                                ' Val parses the column's value as a number and CInt converts it;
                                ' a value that does not start with a number gives 0.
                                info.Reference = CInt(Val(reader("Reference")))
                                info.OutputIndex = CInt(Val(reader("OutputIndex")))
                                info.OutputType = CType(CInt(Val(reader("OutputType"))), OutputTypeEnum)
                                info.Guid = DatabaseMethods.SafeItem(Of Guid)(reader, "Guid", Guid.Empty)
                                info.LastModifiedUtc = DatabaseMethods.SafeItem(Of Date)(reader, "LastModifiedDateUtc", Date.MinValue)
                                ' OcpShared chooses how to parse the Settings column from the
                                ' output type read just above, so the type must be set first.
                                Dim settings As OcpOutputSettingsBase = OcpShared.GetOutputSettingsFromDataReader(reader, info.OutputType)
                                If settings IsNot Nothing Then
                                    info.Name = settings.Name
                                    info.Destination = OcpShared.GetDestinationTextFromOutputSettings(settings, info.OutputType)
                                    info.OutputTypeReference = settings.OutputTypeReference
                                Else
                                    ___BRDebug.Append(String.Format("No settings read for output {0} of type {1}", info.Reference, info.OutputType), DebugMode.Detailed, DebugIndent.None)
                                    info.OutputTypeReference = info.OutputType.ToString()
                                End If
                                outputInfos.Add(info)
                            End While
                        End Using
                    End Using
                End Using
                Return New ObjectResult(Of List(Of OCPOutputInfo))(outputInfos)
            Catch ex As Exception
                Dim message As String = ___BRDebug.ReportError("reading the OCP Output information from the database", ex, True, False)
                Return New ObjectResult(Of List(Of OCPOutputInfo))(message, ex)
            End Try
        End Function


        ''' <summary>
        ''' Returns Nothing when no row has this reference; otherwise the output type is read first
        ''' so OcpShared can pick the settings class. Database errors reach the caller.
        ''' </summary>
        Public Async Function ReadOutputSettingsAsync(reference As Integer) As Task(Of OcpOutputSettingsBase)
            Dim settings As OcpOutputSettingsBase = Nothing
            Using cn As SqlConnection = Await _MyriadDatabase.GetNewDbConnectionAsync(False)
                Using cmd As New SqlCommand("SELECT [Reference],[OutputType],[Settings] FROM [OcpOutputs] WHERE [Reference] = @Reference", cn)
                    cmd.Parameters.AddWithValue("@Reference", reference)
                    Using reader As SqlDataReader = Await DatabaseMethods.ExecuteReaderRetryAsync(cmd, 5, 250)
                        If Await reader.ReadAsync() Then
                            Dim outputType As OutputTypeEnum = CType(CInt(Val(reader("OutputType"))), OutputTypeEnum)
                            settings = OcpShared.GetOutputSettingsFromDataReader(reader, outputType)
                        End If
                    End Using
                End Using
            End Using
            Return settings
        End Function

    End Class


End Namespace
