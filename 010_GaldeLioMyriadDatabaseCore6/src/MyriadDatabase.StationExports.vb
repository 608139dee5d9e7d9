Imports System.Data.SqlClient
Imports System.Threading.Tasks
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.StationExports
Imports Newtonsoft.Json

' A station's exports (the other playout systems its logs are sent to), kept as station settings
' named "StationExports.<reference>", each holding the export's type, description, enabled state
' and its own settings string, under the station whose settings the station uses.
Partial Public Class MyriadDatabase
    Inherits MyriadDatabaseBase

    Private Const StationExportPrefix As String = "StationExports."

    Private Class StoredStationExport
        Public Property ExportType As StationExportTypeEnum
        Public Property Settings As String
        Public Property Description As String
        Public Property IsEnabled As Boolean = True
    End Class

    ''' <summary>
    ''' The station's exports in reference order; an export of a type this version does not know is
    ''' left out.
    ''' </summary>
    Public Async Function ReadStationExportsAsync(stationId As Integer, silentMode As Boolean) As Task(Of ObjectResult(Of List(Of IStationExportSettings)))
        Try
            Using connection = Await GetNewDbConnectionAsync(False)
                If connection Is Nothing Then Return New ObjectResult(Of List(Of IStationExportSettings)) With {.FailMessage = My.Resources.DatabaseResources.NoDatabaseObjectText}
                Using command As New SqlCommand("SELECT [Item],[Value] FROM [StationSettings] WHERE [StationId]=@StationId AND [Item] LIKE @Prefix", connection)
                    command.Parameters.Add("@StationId", SqlDbType.Int).Value = If(GetStationSettings(stationId, True)?.SettingsStationId, stationId)
                    command.Parameters.Add("@Prefix", SqlDbType.NVarChar).Value = StationExportPrefix & "%"
                    Dim exports As New List(Of IStationExportSettings)
                    Using reader = Await command.ExecuteReaderAsync()
                        While Await reader.ReadAsync()
                            Dim reference As Integer
                            If Not Integer.TryParse(DatabaseMethods.SafeItem(reader, "Item", "").Substring(StationExportPrefix.Length), reference) Then Continue While
                            Dim stored = JsonConvert.DeserializeObject(Of StoredStationExport)(DatabaseMethods.SafeItem(reader, "Value", "{}"))
                            Dim known = DbCoreShared.GetAllAvailableStationExports().FirstOrDefault(Function(e) e.ExportType = stored?.ExportType)
                            If known Is Nothing Then Continue While
                            Dim export = CType(Activator.CreateInstance(known.GetType()), IStationExportSettings)
                            export.SetFromSettingsString(stored.Settings)
                            export.Description = stored.Description
                            export.IsEnabled = stored.IsEnabled
                            export.Reference = reference
                            export.StationId = stationId
                            exports.Add(export)
                        End While
                    End Using
                    Return New ObjectResult(Of List(Of IStationExportSettings))(exports.OrderBy(Function(e) e.Reference).ToList())
                End Using
            End Using
        Catch ex As Exception
            Return New ObjectResult(Of List(Of IStationExportSettings))(Nothing, ReportError("reading the station's exports", ex, silentMode))
        End Try
    End Function

    ''' <summary>
    ''' Stores a new export for its station under the next free reference, which is the result.
    ''' </summary>
    Public Async Function WriteNewStationExportAsync(export As IStationExportSettings) As Task(Of IntegerResult)
        If export Is Nothing Then Return New IntegerResult(0, My.Resources.DatabaseResources.NoDatabaseObjectText)
        Dim existing = Await ReadStationExportsAsync(export.StationId, True)
        If existing?.FailOrExceptionMessage() > "" Then Return New IntegerResult(0, existing.FailOrExceptionMessage())
        Dim reference As Integer = If(existing.Result.Any, existing.Result.Max(Function(e) e.Reference), 0) + 1
        Dim settings = GetStationSettings(export.StationId, True)
        If settings Is Nothing Then Return New IntegerResult(0, My.Resources.DatabaseResources.NoDatabaseObjectText)
        settings.Item(StationExportPrefix & reference.ToString(), "") = JsonConvert.SerializeObject(New StoredStationExport With {.ExportType = export.ExportType, .Settings = export.GetSettingsString(), .Description = export.Description, .IsEnabled = export.IsEnabled})
        Return New IntegerResult(reference)
    End Function

    ''' <summary>
    ''' Checks the station's exports before a log is scheduled or exported: every export must be
    ''' readable and fully set up, and the enabled exports may hold no more formats (distinct export
    ''' types, as the station settings window counts them) than the station's enabler code licenses.
    ''' A station whose code can't be read, or has expired, is licensed for none.
    ''' </summary>
    Public Async Function CheckStationExportFormatsEntitlementsAsync(stationId As Integer) As Task(Of BooleanResult)
        Dim exports = Await ReadStationExportsAsync(stationId, True)
        If exports?.FailOrExceptionMessage() > "" Then Return New BooleanResult(False, exports.FailOrExceptionMessage())
        Dim problems = exports.Result.Where(Function(e) e.IsEnabled AndAlso e.GetSettingsErrors() > "").Select(Function(e) $"{e.Description}: {e.GetSettingsErrors()}").ToList()
        If problems.Any Then Return New BooleanResult(False, String.Join(vbCrLf, problems))
        Dim formatCount As Integer = exports.Result.Where(Function(e) e.IsEnabled).Select(Function(e) e.ExportType).Distinct().Count()
        Dim enabler = Await ReadStationEnablerCodeAsync(stationId, False, False, True)
        If formatCount > If(enabler Is Nothing OrElse enabler.HasExpired, 0, enabler.MyriadScheduleExportFormatCount) Then
            Return New BooleanResult(False, String.Format(My.Resources.DatabaseResources.CurrentlyHave0StationExportFormatsConfiguredNeedToRemoveSomeExportsFromStationSettingsLogImportExportWindowBeforeYouCanExportAnyFurtherLogFilesText, formatCount))
        End If
        Return New BooleanResult(True)
    End Function

End Class
