Imports System.IO
Imports System.Data.SqlClient

Namespace AdvertBreaks

    ''' <summary>
    ''' Storage for a station's advert breaks and their log files.
    ''' </summary>
    Public Class Storage

        Private ReadOnly _MyriadDatabase As MyriadDatabase

        Public Sub New(myriadDatabase As MyriadDatabase)
            _MyriadDatabase = myriadDatabase
        End Sub

        ''' <summary>
        ''' Returns the local working copy of an advert log file whose location is not local (FTP, Dropbox
        ''' or one combined file): the same file name in a folder of the temp folder kept for that
        ''' location type. A local location returns the filename as given.
        ''' </summary>
        Public Function GetLocalAdLogFilename(filename As String, locationType As LogFilesLocation.LocationTypeEnum) As StringResult
            Try
                If locationType = LogFilesLocation.LocationTypeEnum.Local OrElse filename = "" Then Return New StringResult(filename)
                Dim folder = Path.Combine(Path.GetTempPath(), "AdvertLogs", locationType.ToString)
                Directory.CreateDirectory(folder)
                Return New StringResult(Path.Combine(folder, Path.GetFileName(filename)))
            Catch ex As Exception
                Return New StringResult(New BooleanResult(ex))
            End Try
        End Function

        ''' <summary>
        ''' What CheckAndUpdateBreaksAsync found: the stored breaks already matched the advert log files,
        ''' they were imported again, or the check failed.
        ''' </summary>
        Public Class CheckAndUpdateResults
            Inherits BooleanResult

            Public Enum ResultEnum
                StorageUpToDate
                StorageUpdated
                Failed
            End Enum

            Public Shadows Property Result As ResultEnum

            Public Sub New(result As ResultEnum)
                MyBase.New(result <> ResultEnum.Failed)
                Me.Result = result
            End Sub

            Public Sub New(result As ResultEnum, failMessage As String)
                Me.New(result)
                Me.FailMessage = failMessage
            End Sub

        End Class

        ''' <summary>
        ''' Reads the station's stored breaks whose reference time lies from firstDateUtc to lastDateUtc,
        ''' each with its adverts in position order.
        ''' </summary>
        Public Async Function ReadBreaksAsync(stationId As Integer, firstDateUtc As DateTime, lastDateUtc As DateTime, silentMode As Boolean) As Task(Of ObjectResult(Of List(Of AdvertBreak)))
            Dim breaks As New List(Of AdvertBreak)
            Try
                Using cn = Await _MyriadDatabase.GetNewDbConnectionAsync()
                    Using cm As New SqlCommand("SELECT * FROM AdvertBreaks WHERE StationId=@StationId AND ReferenceDateTimeUtc>=@FirstDate AND ReferenceDateTimeUtc<=@LastDate ORDER BY ReferenceDateTimeUtc, Position", cn)
                        cm.Parameters.Add("@StationId", SqlDbType.Int).Value = stationId
                        cm.Parameters.Add("@FirstDate", SqlDbType.DateTime).Value = firstDateUtc
                        cm.Parameters.Add("@LastDate", SqlDbType.DateTime).Value = lastDateUtc
                        Using reader = Await cm.ExecuteReaderAsync()
                            Dim current As AdvertBreak = Nothing
                            While Await reader.ReadAsync()
                                Dim breakDate = DateTime.SpecifyKind(CDate(reader("ReferenceDateTimeUtc")), DateTimeKind.Utc)
                                If current Is Nothing OrElse current.ReferenceDateTimeUtc <> breakDate Then
                                    current = New AdvertBreak With {.StationId = stationId, .ReferenceDateTimeUtc = breakDate, .ParentLogReference = CInt(reader("ParentLogReference"))}
                                    breaks.Add(current)
                                End If
                                current.AddAdvertToBreak(New AdvertBreakItem With {
                                    .ReferenceDateTimeUtc = breakDate,
                                    .Position = CInt(reader("Position")),
                                    .MediaId = CInt(reader("MediaId")),
                                    .MediaExternalReference = reader("MediaExternalReference").ToString,
                                    .AdvertTitle = reader("AdvertTitle").ToString,
                                    .AdvertSubTitle = reader("AdvertSubTitle").ToString,
                                    .ReferenceLength = TimeSpan.FromSeconds(CDbl(reader("ReferenceLength"))),
                                    .SchedulerReference = reader("SchedulerReference").ToString,
                                    .Notes = reader("Notes").ToString})
                            End While
                        End Using
                    End Using
                End Using
                Return New ObjectResult(Of List(Of AdvertBreak))(breaks)
            Catch ex As Exception
                Return New ObjectResult(Of List(Of AdvertBreak)) With {.FailMessage = ___BRDebug.ReportError("Reading advert breaks", ex, silentMode)}
            End Try
        End Function

        ''' <summary>
        ''' Imports the breaks again when an advert log file of the range was written after the breaks
        ''' of the range were last stored.
        ''' </summary>
        Public Async Function CheckAndUpdateBreaksAsync(stationId As Integer, firstDateUtc As DateTime, lastDateUtc As DateTime, progress As ProgressClass, silentMode As Boolean) As Task(Of CheckAndUpdateResults)
            Dim settings = _MyriadDatabase.GetStationSettings(stationId, silentMode)
            If settings?.AdvertLogs Is Nothing Then Return New CheckAndUpdateResults(CheckAndUpdateResults.ResultEnum.Failed, "No advert log settings")
            Dim lastImportUtc As DateTime = DateTime.MinValue
            Try
                Using cn = Await _MyriadDatabase.GetNewDbConnectionAsync()
                    Using cm As New SqlCommand("SELECT MAX(DateImportedUtc) FROM AdvertBreaks WHERE StationId=@StationId AND ReferenceDateTimeUtc>=@FirstDate AND ReferenceDateTimeUtc<=@LastDate", cn)
                        cm.Parameters.Add("@StationId", SqlDbType.Int).Value = stationId
                        cm.Parameters.Add("@FirstDate", SqlDbType.DateTime).Value = firstDateUtc
                        cm.Parameters.Add("@LastDate", SqlDbType.DateTime).Value = lastDateUtc
                        Dim value = Await cm.ExecuteScalarAsync()
                        If value IsNot Nothing AndAlso Not IsDBNull(value) Then lastImportUtc = CDate(value)
                    End Using
                End Using
            Catch ex As Exception
                Return New CheckAndUpdateResults(CheckAndUpdateResults.ResultEnum.Failed, ___BRDebug.ReportError("Checking advert breaks", ex, silentMode))
            End Try
            Dim isOutOfDate As Boolean = False
            For Each filename In GetLogFilenamesForRange(settings, firstDateUtc, lastDateUtc)
                If File.Exists(filename) AndAlso File.GetLastWriteTimeUtc(filename) > lastImportUtc Then isOutOfDate = True
            Next
            If Not isOutOfDate Then Return New CheckAndUpdateResults(CheckAndUpdateResults.ResultEnum.StorageUpToDate)
            Dim importResult = Await ImportFromLogFilesAsync(stationId, firstDateUtc, lastDateUtc, progress, silentMode)
            If importResult.Result Then Return New CheckAndUpdateResults(CheckAndUpdateResults.ResultEnum.StorageUpdated)
            Return New CheckAndUpdateResults(CheckAndUpdateResults.ResultEnum.Failed, importResult.FailOrExceptionMessage)
        End Function

        ''' <summary>
        ''' Reads the advert log files of each day of the range and replaces the station's stored breaks
        ''' of the range with the adverts found there, grouped into breaks by their reference time.
        ''' </summary>
        Public Async Function ImportFromLogFilesAsync(stationId As Integer, firstDateUtc As DateTime, lastDateUtc As DateTime, progress As ProgressClass, silentMode As Boolean) As Task(Of BooleanResult)
            Dim settings = _MyriadDatabase.GetStationSettings(stationId, silentMode)
            If settings?.AdvertLogs Is Nothing Then Return New BooleanResult(False) With {.FailMessage = "No advert log settings"}
            Dim adverts As New List(Of AdvertBreakItem)
            Dim dayLocal As Date = firstDateUtc.ToLocalTime.Date
            While dayLocal <= lastDateUtc.ToLocalTime.Date
                For Each filename In GetLogFilenamesForRange(settings, dayLocal.ToUniversalTime, dayLocal.ToUniversalTime)
                    If Not File.Exists(filename) Then Continue For
                    Dim logFile As New ScheduledLogFile(_MyriadDatabase, stationId, settings.AdvertLogs.MediaFieldIsExternalReference, progress)
                    If Not Await logFile.LoadFileAsync(filename, dayLocal, True, ScheduledLogFile.LoadPeriodEnum.All) Then
                        Return New BooleanResult(False) With {.FailMessage = String.Format(My.Resources.DatabaseResources.LoadingLogFile0Text, filename)}
                    End If
                    For Each item In logFile.LogItems
                        If item.ItemType = MyriadCore6.MyriadItemTypes.AdvertBreakStart OrElse item.ItemType = MyriadCore6.MyriadItemTypes.AdvertBreakEnd Then Continue For
                        ' A time of day alone takes the date of the file's day, as the log merge does.
                        If item.ReferenceDateTimeUtc.Date <= Date.MinValue Then item.ReferenceDateTimeUtc = (dayLocal + item.ReferenceDateTimeUtc.TimeOfDay).ToUniversalTime
                        If item.ReferenceDateTimeUtc >= firstDateUtc AndAlso item.ReferenceDateTimeUtc <= lastDateUtc Then adverts.Add(New AdvertBreakItem(item))
                    Next
                Next
                dayLocal = dayLocal.AddDays(1)
            End While
            Try
                Using cn = Await _MyriadDatabase.GetNewDbConnectionAsync()
                    Using tr = cn.BeginTransaction()
                        Using cm As New SqlCommand("DELETE FROM AdvertBreaks WHERE StationId=@StationId AND ReferenceDateTimeUtc>=@FirstDate AND ReferenceDateTimeUtc<=@LastDate", cn, tr)
                            cm.Parameters.Add("@StationId", SqlDbType.Int).Value = stationId
                            cm.Parameters.Add("@FirstDate", SqlDbType.DateTime).Value = firstDateUtc
                            cm.Parameters.Add("@LastDate", SqlDbType.DateTime).Value = lastDateUtc
                            Await cm.ExecuteNonQueryAsync()
                        End Using
                        Dim importedUtc = DateTime.UtcNow
                        For Each breakAdverts In adverts.GroupBy(Function(a) a.ReferenceDateTimeUtc)
                            Dim position As Integer = 0
                            For Each advert In breakAdverts
                                position += 1
                                Using cm As New SqlCommand("INSERT INTO AdvertBreaks (StationId, ReferenceDateTimeUtc, Position, ParentLogReference, MediaId, MediaExternalReference, AdvertTitle, AdvertSubTitle, ReferenceLength, SchedulerReference, Notes, DateImportedUtc) " &
                                                           "VALUES (@StationId, @ReferenceDateTimeUtc, @Position, 0, @MediaId, @MediaExternalReference, @AdvertTitle, @AdvertSubTitle, @ReferenceLength, @SchedulerReference, @Notes, @DateImportedUtc)", cn, tr)
                                    With cm.Parameters
                                        .Add("@StationId", SqlDbType.Int).Value = stationId
                                        .Add("@ReferenceDateTimeUtc", SqlDbType.DateTime).Value = advert.ReferenceDateTimeUtc
                                        .Add("@Position", SqlDbType.Int).Value = position
                                        .Add("@MediaId", SqlDbType.Int).Value = advert.MediaId
                                        .Add("@MediaExternalReference", SqlDbType.NVarChar).Value = If(advert.MediaExternalReference, "")
                                        .Add("@AdvertTitle", SqlDbType.NVarChar).Value = If(advert.AdvertTitle, "")
                                        .Add("@AdvertSubTitle", SqlDbType.NVarChar).Value = If(advert.AdvertSubTitle, "")
                                        .Add("@ReferenceLength", SqlDbType.Real).Value = advert.ReferenceLength.TotalSeconds
                                        .Add("@SchedulerReference", SqlDbType.NVarChar).Value = If(advert.SchedulerReference, "")
                                        .Add("@Notes", SqlDbType.NVarChar).Value = If(advert.Notes, "")
                                        .Add("@DateImportedUtc", SqlDbType.DateTime).Value = importedUtc
                                    End With
                                    Await cm.ExecuteNonQueryAsync()
                                End Using
                            Next
                        Next
                        tr.Commit()
                    End Using
                End Using
                Return New BooleanResult(True)
            Catch ex As Exception
                Return New BooleanResult(False) With {.FailMessage = ___BRDebug.ReportError("Importing advert breaks", ex, silentMode)}
            End Try
        End Function

        ''' <summary>
        ''' The advert log files of each local day from firstDateUtc to lastDateUtc: the files
        ''' themselves in a local folder, else their local working copies.
        ''' </summary>
        Private Function GetLogFilenamesForRange(settings As StationSettings, firstDateUtc As DateTime, lastDateUtc As DateTime) As List(Of String)
            Dim filenames As New List(Of String)
            Dim dayLocal As Date = firstDateUtc.ToLocalTime.Date
            While dayLocal <= lastDateUtc.ToLocalTime.Date
                For Each filename In settings.AdvertLogs.GetLogFilenames(dayLocal, False)
                    Dim localName = GetLocalAdLogFilename(filename, settings.AdvertLogs.LocationType)
                    If localName.Result > "" AndAlso Not filenames.Contains(localName.Result) Then filenames.Add(localName.Result)
                Next
                dayLocal = dayLocal.AddDays(1)
            End While
            Return filenames
        End Function

    End Class

End Namespace
