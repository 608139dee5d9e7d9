Imports System.Data.SqlClient
Imports System.Threading.Tasks
Imports GaldeLio.Common6
Imports Newtonsoft.Json

' The clock and preset look-ups the clock editor, the schedule element browser and the scheduling
' view call: clocks by name, the show titles clocks use, the clocks that use a station rules set,
' and the scheduling presets kept as station settings named "SchedulingPreset.<name>".
Namespace Schedule
Partial Public Class Storage

    Private Const SchedulingPresetPrefix As String = "SchedulingPreset."

    ''' <summary>
    ''' The station's clock of that name (case ignored), or a result holding Nothing when there is
    ''' none.
    ''' </summary>
    Public Function ReadClockByName(stationId As Integer, clockName As String, silentMode As Boolean) As ObjectResult(Of Clock)
        Dim names = ReadClockNames(stationId, silentMode)
        If names Is Nothing Then Return New ObjectResult(Of Clock) With {.FailMessage = My.Resources.DatabaseResources.ReadingClockNamesFromDatabaseText}
        Dim match = names.FirstOrDefault(Function(n) String.Equals(n.Item2, clockName, StringComparison.CurrentCultureIgnoreCase))
        If match Is Nothing Then Return New ObjectResult(Of Clock)(CType(Nothing, Clock))
        Return ReadClock(match.Item1, "", _MyriadDatabase.GetStationAttributesId(stationId), False, silentMode)
    End Function

    ''' <summary>
    ''' The distinct show titles of the station's clocks, in order.
    ''' </summary>
    Public Async Function ReadClockShowTitlesAsync(stationId As Integer) As Task(Of ObjectResult(Of List(Of String)))
        Dim clocks = Await ReadClockInfosAsync(stationId, False, True)
        If clocks Is Nothing Then Return New ObjectResult(Of List(Of String)) With {.FailMessage = My.Resources.DatabaseResources.ReadingClockInfosFromDatabaseText}
        Return New ObjectResult(Of List(Of String))((From c In clocks Where Not String.IsNullOrWhiteSpace(c.ShowTitle) Select c.ShowTitle.Trim()).Distinct().OrderBy(Function(t) t).ToList())
    End Function

    ''' <summary>
    ''' The clocks (not deleted) that use the given station rules set.
    ''' </summary>
    Public Async Function ReadClocksUsingStationRuleAsync(rulesReference As Integer) As Task(Of ObjectResult(Of List(Of ClockInfo)))
        Try
            Using connection = Await _MyriadDatabase.GetNewDbConnectionAsync(False)
                If connection Is Nothing Then Return New ObjectResult(Of List(Of ClockInfo)) With {.FailMessage = My.Resources.DatabaseResources.OpeningConnectionToDatabaseToReadClockInfosText}
                Using cmd As New SqlCommand("SELECT * FROM Clocks WHERE ClockReference>0 AND StationRulesReference=@RulesReference AND (ItemStatus IS NULL OR ItemStatus<>@NotItemStatus) ORDER BY ClockName", connection)
                    cmd.Parameters.Add("@RulesReference", SqlDbType.Int).Value = rulesReference
                    cmd.Parameters.Add("@NotItemStatus", SqlDbType.Int).Value = ItemStatusFlags.Deleted
                    Dim clocks As New List(Of ClockInfo)
                    Using reader = Await cmd.ExecuteReaderAsync()
                        Do While Await reader.ReadAsync()
                            Dim info As New ClockInfo
                            FillClockInfoFromReader(info, reader)
                            clocks.Add(info)
                        Loop
                    End Using
                    Return New ObjectResult(Of List(Of ClockInfo))(clocks)
                End Using
            End Using
        Catch ex As Exception
            Return New ObjectResult(Of List(Of ClockInfo)) With {.Exception = ex}
        End Try
    End Function

    ''' <summary>
    ''' The station's saved scheduling presets, by name.
    ''' </summary>
    Public Function ReadSchedulingPresets(stationId As Integer) As ObjectResult(Of List(Of SchedulingPreset))
        Try
            Using connection = _MyriadDatabase.GetNewDbConnection(False)
                If connection Is Nothing Then Return New ObjectResult(Of List(Of SchedulingPreset)) With {.FailMessage = My.Resources.DatabaseResources.NoDatabaseObjectText}
                Using cmd As New SqlCommand("SELECT [Item],[Value] FROM [StationSettings] WHERE [StationId]=@StationId AND [Item] LIKE @Prefix ORDER BY [Item]", connection)
                    cmd.Parameters.Add("@StationId", SqlDbType.Int).Value = If(_MyriadDatabase.GetStationSettings(stationId, True)?.SettingsStationId, stationId)
                    cmd.Parameters.Add("@Prefix", SqlDbType.NVarChar).Value = SchedulingPresetPrefix & "%"
                    Dim presets As New List(Of SchedulingPreset)
                    Using reader = cmd.ExecuteReader()
                        While reader.Read()
                            Dim settings As Scheduling.ScheduleLogSettings = Nothing
                            Try
                                settings = JsonConvert.DeserializeObject(Of Scheduling.ScheduleLogSettings)(DatabaseMethods.SafeItem(reader, "Value", ""), New JsonSerializerSettings With {.DefaultValueHandling = DefaultValueHandling.IgnoreAndPopulate})
                            Catch ex As Exception
                            End Try
                            If settings IsNot Nothing Then
                                presets.Add(New SchedulingPreset With {.PresetName = DatabaseMethods.SafeItem(reader, "Item", "").Substring(SchedulingPresetPrefix.Length), .Settings = settings})
                            End If
                        End While
                    End Using
                    Return New ObjectResult(Of List(Of SchedulingPreset))(presets)
                End Using
            End Using
        Catch ex As Exception
            Return New ObjectResult(Of List(Of SchedulingPreset)) With {.Exception = ex}
        End Try
    End Function

    ''' <summary>
    ''' Saves the settings as the station's preset of that name, replacing one of the same name.
    ''' </summary>
    Public Function WriteSchedulingPreset(stationId As Integer, presetName As String, settings As Scheduling.ScheduleLogSettings) As BooleanResult
        If String.IsNullOrWhiteSpace(presetName) OrElse settings Is Nothing Then Return New BooleanResult(False)
        Dim stationSettings = _MyriadDatabase.GetStationSettings(stationId, True)
        If stationSettings Is Nothing Then Return New BooleanResult(False, My.Resources.DatabaseResources.NoDatabaseObjectText)
        Try
            stationSettings.Item(SchedulingPresetPrefix & presetName.Trim(), "") = JsonConvert.SerializeObject(settings)
            Return New BooleanResult(True)
        Catch ex As Exception
            Return New BooleanResult(False, ex)
        End Try
    End Function

    ''' <summary>
    ''' Removes the station's preset of that name.
    ''' </summary>
    Public Function DeleteSchedulingPreset(stationId As Integer, presetName As String) As BooleanResult
        Dim stationSettings = _MyriadDatabase.GetStationSettings(stationId, True)
        If stationSettings Is Nothing Then Return New BooleanResult(False, My.Resources.DatabaseResources.NoDatabaseObjectText)
        Try
            ' A value equal to its default removes the row.
            stationSettings.Item(SchedulingPresetPrefix & presetName, "") = ""
            Return New BooleanResult(True)
        Catch ex As Exception
            Return New BooleanResult(False, ex)
        End Try
    End Function

End Class
End Namespace
