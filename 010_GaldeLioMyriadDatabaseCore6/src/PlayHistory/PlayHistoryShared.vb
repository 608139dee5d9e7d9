Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports CsvHelper
Imports CsvHelper.Configuration
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.PlayHistory
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.PlayHistory

Namespace PlayHistory

    ''' <summary>
    ''' Copyright reports and play log exports. Report formats are xml templates in the Reports\Copyright\Templates
    ''' folder (copied there from Docs\Templates\CopyrightReports by DbCoreShared.CopyReportTemplates). Each column
    ''' takes the property named FieldName from its FieldSource: "PlayLog" (the play log, its view model first),
    ''' "MediaItem" or "Copyright" (the played media item's copyright details).
    ''' </summary>
    Public Class PlayHistoryShared

        Public Const FieldSourcePlayLog As String = "PlayLog"
        Public Const FieldSourceMediaItem As String = "MediaItem"
        Public Const FieldSourceCopyright As String = "Copyright"

        Public Class RunCopyrightParams
            Public Property MyriadDatabase As MyriadDatabase
            ''' <summary>The station whose attributes are read with the media items.</summary>
            Public Property StationId As Integer
            Public Property Format As CopyrightReportFormat
            Public Property PlayLogs As List(Of PlayLogItemViewModel)
            Public Property Progress As ProgressItem
        End Class

        ''' <summary>
        ''' Reads every report format (*.xml) in the database's copyright report templates folder. A file that can't
        ''' be read is reported and left out.
        ''' </summary>
        Public Shared Function ReadAvailableCopyrightReportFormats(myriadDatabase As MyriadDatabase) As List(Of CopyrightReportFormat)
            Dim result As New List(Of CopyrightReportFormat)
            Dim templatesPath As String = Path.Combine(myriadDatabase.FileLocations.Reports, "Copyright", "Templates")
            If Not Directory.Exists(templatesPath) Then Return result
            Dim serializer As New Xml.Serialization.XmlSerializer(GetType(CopyrightReportFormat))
            For Each filename In Directory.GetFiles(templatesPath, "*.xml").OrderBy(Function(f) f)
                Try
                    Using reader As New StreamReader(filename)
                        Dim format = DirectCast(serializer.Deserialize(reader), CopyrightReportFormat)
                        format.Filename = filename
                        If String.IsNullOrWhiteSpace(format.Name) Then format.Name = Path.GetFileNameWithoutExtension(filename)
                        result.Add(format)
                    End Using
                Catch ex As Exception
                    ___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.ReadingMetadataFromFile0Text, filename), ex, True)
                End Try
            Next
            Return result
        End Function

        ''' <summary>
        ''' One result item for each play log (previews only when the format includes them), with one value for each
        ''' column of the format, in column order. Collated formats are ordered by user name, then start time.
        ''' </summary>
        Public Shared Async Function RunCopyrightReportAsync(params As RunCopyrightParams) As Task(Of ObjectResult(Of List(Of CopyrightReportResultItem)))
            Dim format As CopyrightReportFormat = params?.Format
            If format Is Nothing Then Return New ObjectResult(Of List(Of CopyrightReportResultItem))(My.Resources.DatabaseResources.YouMustSelectCopyrightReportTemplateToUseText)

            ' every column must name a readable property of its source
            Dim getters As New List(Of Func(Of PlayLogItemViewModel, MediaItem, Object))
            For Each column In format.Columns
                Dim getter = GetColumnGetter(column)
                If getter.Result Is Nothing Then Return New ObjectResult(Of List(Of CopyrightReportResultItem))(getter.FailMessage)
                getters.Add(getter.Result)
            Next

            Dim playLogs As IEnumerable(Of PlayLogItemViewModel) = If(params.PlayLogs, New List(Of PlayLogItemViewModel)).Where(Function(pl) pl?.PlayLog IsNot Nothing)
            If Not format.IncludePreview Then playLogs = playLogs.Where(Function(pl) Not pl.PlayLog.PreviewMode)
            If format.CollateResults Then playLogs = playLogs.OrderBy(Function(pl) pl.PlayLog.MyriadLoginName).ThenBy(Function(pl) pl.PlayLog.StartDateTimeUtc)
            Dim logs = playLogs.ToList()

            Dim mediaItems As New Dictionary(Of Integer, MediaItem)
            Dim results As New List(Of CopyrightReportResultItem)
            For i = 0 To logs.Count - 1
                Dim playLog = logs(i)
                Dim item As MediaItem = playLog.PlayLog.MediaItem
                If item Is Nothing AndAlso playLog.PlayLog.MediaId > 0 AndAlso params.MyriadDatabase IsNot Nothing Then
                    If Not mediaItems.TryGetValue(playLog.PlayLog.MediaId, item) Then
                        Dim mediaId = playLog.PlayLog.MediaId
                        item = Await Task.Run(Function() params.MyriadDatabase.Media.ReadItem(mediaId, params.StationId, MediaItemAdditionalInfoEnum.All, True, True))
                        mediaItems(mediaId) = item
                    End If
                End If
                Dim resultItem As New CopyrightReportResultItem With {.PlayLog = playLog}
                For c = 0 To getters.Count - 1
                    resultItem.Values.Add(FormatValue(getters(c)(playLog, item), format.Columns(c).FieldFormat))
                Next
                results.Add(resultItem)
                If params.Progress IsNot Nothing Then params.Progress.Progress = 100 * (i + 1) / logs.Count
            Next
            If params.Progress IsNot Nothing Then params.Progress.Success = ProgressItem.SuccessEnum.Success
            Return New ObjectResult(Of List(Of CopyrightReportResultItem))(results)
        End Function

        ''' <summary>
        ''' Writes the column titles, then one row for each result item, separated by the format's CSV separator.
        ''' </summary>
        Public Shared Async Function ExportCopyrightReportToCsvFileAsync(items As List(Of CopyrightReportResultItem), format As CopyrightReportFormat, filename As String) As Task(Of BooleanResult)
            Try
                If format Is Nothing Then Return New BooleanResult(False, My.Resources.DatabaseResources.YouMustSelectCopyrightReportTemplateToUseText)
                Dim separator As String = If(String.IsNullOrEmpty(format.CsvExportSeparator), ",", format.CsvExportSeparator)
                Await Task.Run(Sub()
                                   Using writer As New StreamWriter(filename, False, Text.Encoding.UTF8)
                                       Using csv As New CsvWriter(writer, New CsvConfiguration(CultureInfo.InvariantCulture) With {.Delimiter = separator}, False)
                                           For Each column In format.Columns
                                               csv.WriteField(column.Title)
                                           Next
                                           csv.NextRecord()
                                           For Each item In If(items, New List(Of CopyrightReportResultItem))
                                               For Each value In item.Values
                                                   csv.WriteField(Convert.ToString(value, CultureInfo.InvariantCulture))
                                               Next
                                               csv.NextRecord()
                                           Next
                                       End Using
                                   End Using
                               End Sub)
                Return BooleanResult.TrueResult()
            Catch ex As Exception
                Return New BooleanResult(String.Format(My.Resources.AnalysisResources.WritingCopyrightReportToFile0Text, filename), ex)
            End Try
        End Function

        ''' <summary>
        ''' Writes one CSV row for each play log, under a header row of the column names.
        ''' </summary>
        Public Shared Async Function ExportPlayLogsToCsvFileAsync(playLogs As List(Of PlayLogItemViewModel), myriadDatabase As MyriadDatabase, filename As String, separator As String) As Task(Of BooleanResult)
            Try
                Dim rows = If(playLogs, New List(Of PlayLogItemViewModel)).Where(Function(pl) pl?.PlayLog IsNot Nothing).Select(
                    Function(pl) New PlayLogCsvRow With {
                        .StartTime = pl.StartDateLocal.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture),
                        .EndTime = pl.EndDateLocal.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture),
                        .Station = pl.StationName,
                        .Location = pl.LocationName,
                        .MediaId = pl.PlayLog.MediaId,
                        .ItemType = pl.PlayLog.ItemType.EnumName,
                        .Title = pl.ItemTitle,
                        .Artist = pl.FirstArtistName,
                        .PlayedSeconds = CInt(Math.Round(pl.PlayLog.PlayedDuration.TotalSeconds)),
                        .OnAir = pl.OnAirCaption,
                        .Segment = pl.SegmentCaption,
                        .Preview = pl.PlayLog.PreviewMode,
                        .User = pl.PlayLog.MyriadLoginName,
                        .SchedulerReference = pl.PlayLog.ExtSchedulerReference}).ToList()
                Await Task.Run(Sub()
                                   Using writer As New StreamWriter(filename, False, Text.Encoding.UTF8)
                                       Using csv As New CsvWriter(writer, New CsvConfiguration(CultureInfo.InvariantCulture) With {.Delimiter = If(String.IsNullOrEmpty(separator), ",", separator)}, False)
                                           csv.WriteRecords(rows)
                                       End Using
                                   End Using
                               End Sub)
                Return BooleanResult.TrueResult()
            Catch ex As Exception
                Return New BooleanResult(String.Format(My.Resources.DatabaseResources.WritingReportTo0Text, filename), ex)
            End Try
        End Function

        ''' <summary>
        ''' Writes the play logs as advert reconciliation lines, in the layout that the file's extension selects (as the
        ''' playout writes them). The media field is the media item's external reference when asked; the times are UTC
        ''' when asked, else local.
        ''' </summary>
        Public Shared Function ExportPlayLogsToRecAsync(playLogs As List(Of PlayLogItemViewModel), myriadDatabase As MyriadDatabase, filename As String, mediaFieldIsExternalReference As Boolean, useUtcTimes As Boolean) As BooleanResult
            Try
                Dim builder As New Text.StringBuilder
                For Each playLog In If(playLogs, New List(Of PlayLogItemViewModel))
                    Dim advertLogItem = playLog?.ToAdvertLogItem()
                    If advertLogItem Is Nothing Then Continue For
                    Dim mediaField As String = ToInvariantString(advertLogItem.MediaId)
                    If mediaFieldIsExternalReference Then
                        Dim item As MediaItem = playLog.PlayLog.MediaItem
                        If item Is Nothing AndAlso myriadDatabase IsNot Nothing AndAlso advertLogItem.MediaId > 0 Then item = myriadDatabase.Media.ReadItem(advertLogItem.MediaId, True)
                        If item IsNot Nothing Then mediaField = item.ExternalReference
                    End If
                    Dim lineTime As Date = If(useUtcTimes, advertLogItem.DateTimeUtc, advertLogItem.DateTimeUtc.ToLocalTime)
                    builder.Append(ScheduledLogFile.Adverts.CreateAutoFormatLogFileLine(lineTime, "", mediaField, advertLogItem.AdvertTitle, advertLogItem.SchedulerReference,
                                                                                       advertLogItem.Duration, "", 0, Path.GetExtension(filename)))
                    builder.Append(vbCrLf)
                Next
                File.WriteAllText(filename, builder.ToString)
                Return BooleanResult.TrueResult()
            Catch ex As Exception
                Return New BooleanResult(String.Format(My.Resources.DatabaseResources.WritingReportTo0Text, filename), ex)
            End Try
        End Function

        ''' <summary>
        ''' A value with the field format "0" is a whole number (a time span gives its seconds); any other format is
        ''' applied to a formattable value; no value gives "".
        ''' </summary>
        Private Shared Function FormatValue(value As Object, fieldFormat As String) As Object
            If value Is Nothing Then Return ""
            If fieldFormat = "0" Then
                If TypeOf value Is TimeSpan Then Return CInt(Math.Round(DirectCast(value, TimeSpan).TotalSeconds))
                If IsNumeric(value) Then Return CInt(value)
            End If
            If Not String.IsNullOrEmpty(fieldFormat) AndAlso TypeOf value Is IFormattable Then Return DirectCast(value, IFormattable).ToString(fieldFormat, CultureInfo.CurrentCulture)
            Return value.ToString
        End Function

        Private Shared Function FindProperty(type As Type, name As String) As PropertyInfo
            If String.IsNullOrWhiteSpace(name) Then Return Nothing
            Dim prop = type.GetProperty(name, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
            If prop IsNot Nothing AndAlso prop.CanRead AndAlso prop.GetIndexParameters().Length = 0 Then Return prop
            Return Nothing
        End Function

        ''' <summary>
        ''' A reader of the column's value from a play log and its media item, or a failure naming the column and the
        ''' field that its source doesn't have.
        ''' </summary>
        Private Shared Function GetColumnGetter(column As CopyrightReportColumn) As ObjectResult(Of Func(Of PlayLogItemViewModel, MediaItem, Object))
            Dim columnName As String = If(column.Title, column.Key)
            Select Case If(column.FieldSource, "").Trim.ToLowerInvariant
                Case FieldSourceMediaItem.ToLowerInvariant
                    Dim prop = FindProperty(GetType(MediaItem), column.FieldName)
                    If prop Is Nothing Then Return New ObjectResult(Of Func(Of PlayLogItemViewModel, MediaItem, Object))(String.Format(My.Resources.DatabaseResources.Column0CouldNotFindFieldname1OnMediaitemOrInaccessibleText, columnName, column.FieldName))
                    Return New ObjectResult(Of Func(Of PlayLogItemViewModel, MediaItem, Object))(Function(pl, mi) If(mi Is Nothing, Nothing, prop.GetValue(mi)))
                Case FieldSourceCopyright.ToLowerInvariant
                    Dim prop = FindProperty(GetType(MediaCopyright), column.FieldName)
                    If prop Is Nothing Then Return New ObjectResult(Of Func(Of PlayLogItemViewModel, MediaItem, Object))(String.Format(My.Resources.DatabaseResources.Column0CouldNotFindFieldname1OnMediaitemCopyrightOrInaccessibleText, columnName, column.FieldName))
                    Return New ObjectResult(Of Func(Of PlayLogItemViewModel, MediaItem, Object))(Function(pl, mi) If(mi?.Copyright Is Nothing, Nothing, prop.GetValue(mi.Copyright)))
                Case Else
                    Dim viewModelProp = FindProperty(GetType(PlayLogItemViewModel), column.FieldName)
                    If viewModelProp IsNot Nothing Then Return New ObjectResult(Of Func(Of PlayLogItemViewModel, MediaItem, Object))(Function(pl, mi) viewModelProp.GetValue(pl))
                    Dim prop = FindProperty(GetType(PlayLogItem), column.FieldName)
                    If prop Is Nothing Then Return New ObjectResult(Of Func(Of PlayLogItemViewModel, MediaItem, Object))(String.Format(My.Resources.DatabaseResources.Column0CouldNotFindFieldname1OnPlaylogOrInaccessibleText, columnName, column.FieldName))
                    Return New ObjectResult(Of Func(Of PlayLogItemViewModel, MediaItem, Object))(Function(pl, mi) prop.GetValue(pl.PlayLog))
            End Select
        End Function

        ''' <summary>
        ''' The columns of a play log CSV export, in this order.
        ''' </summary>
        Private Class PlayLogCsvRow
            Public Property StartTime As String
            Public Property EndTime As String
            Public Property Station As String
            Public Property Location As String
            Public Property MediaId As Integer
            Public Property ItemType As String
            Public Property Title As String
            Public Property Artist As String
            Public Property PlayedSeconds As Integer
            Public Property OnAir As String
            Public Property Segment As String
            Public Property Preview As Boolean
            Public Property User As String
            Public Property SchedulerReference As String
        End Class

    End Class

End Namespace
