' Turns a list of Myriad log items into a headerless CSV log for WideOrbit.
' WideOrbitAfrStationExport receives grouped items through GenerateTextContentsForGroupedItems and
' builds a WideOrbitAfrLogFile with the media-reference and UTC flags from its settings.
' WideOrbitAfrLogFile drops structural items when it is constructed. GetFileContents then maps
' each remaining item to one WideOrbitEntryFields record, and the order of that record's
' properties sets the column order. GetSplitBy uses the filename format to decide how much of the
' log goes into each group.
Imports GaldeLio.MyriadDatabaseCore6.StationExports.WideOrbit
Imports GaldeLio.Common6
Imports Newtonsoft.Json
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6

Namespace StationExports.WideOrbit
  Friend Class WideOrbitAfrLogFile
    Private ReadOnly _LogItems As List(Of LogItem)
    Private ReadOnly _ExportAsUtc As Boolean
    Private ReadOnly _MediaAsExtRef As Boolean

    ''' <summary>
    ''' Copies into a new list every item except virtual blocks, working audio, log data, source
    ''' blocks, log titles, horizon hours, hidden items and next-day markers, keeping the input
    ''' order; the caller's list is left unchanged.
    ''' </summary>
    Public Sub New(logItems As List(Of LogItem), mediaAsExtRef As Boolean, exportAsUtc As Boolean)
      _ExportAsUtc = exportAsUtc
      _MediaAsExtRef = mediaAsExtRef
      _LogItems = New List(Of LogItem)
      For Each item In logItems
        Select Case item.ItemType
          Case MyriadItemTypes.VirtualBlock, MyriadItemTypes.WorkingAudio, MyriadItemTypes.LogData, MyriadItemTypes.SourceBlock
            Continue For
          Case MyriadItemTypes.LogTitle, MyriadItemTypes.HorizonHour
            Continue For
          Case MyriadItemTypes.Hidden
            Continue For
          Case MyriadItemTypes.NextDayMarker
            Continue For

          Case Else
            _LogItems.Add(item)
        End Select
      Next
    End Sub

    Public Function GetFileContents() As String
      Using sb As New IO.StringWriter
        Dim writerConfig As New CsvHelper.Configuration.CsvConfiguration(Globalization.CultureInfo.InvariantCulture) With {
                      .HasHeaderRecord = False,
                      .NewLine = vbCrLf,
                      .ShouldQuote = Function(args As CsvHelper.ShouldQuoteArgs)
                                       ' Row.Index is the position of the field being written;
                                       ' with WideOrbitEntryFields written in declaration order,
                                       ' 4, 5 and 10 are Title, Artist and NoteTrivia, so
                                       ' reordering those properties moves the quoting.
                                       Select Case args.Row.Index
                                         Case 4, 5, 10 : Return True
                                         Case Else : Return False
                                       End Select
                                     End Function
                      }
        ' leaveOpen is False, so disposing csv also disposes sb; a StringWriter still returns its
        ' text after that, and reading it after this block means the writer has flushed.
        Using csv = New CsvHelper.CsvWriter(sb, writerConfig, False)
          For Each logItem In _LogItems
            Dim line As New WideOrbitEntryFields
            ' Default time for every line; only the Bad commercial break branch replaces it with
            ' the reference time.
            line.ScheduledTime = StationExportHelper.GetTimeString(logItem.EstimatedStartDateTimeUtc, _ExportAsUtc)

            ' Time markers get sync code "#" and value markers "*", both with event ".." and a
            ' title holding the reference time as HH:mm, in UTC or converted to local time.
            If logItem.ItemType = MyriadItemTypes.TimeMarker Then
              line.SyncCode = "#"
              line.EventTypeOrID = ".."
              line.Title = String.Format(Localisation.My.Resources.GeneralResources.ValueTimeMarkerText, If(_ExportAsUtc, logItem.ReferenceDateTimeUtc.ToString("HH:mm"), logItem.ReferenceDateTimeUtc.ToLocalTime.ToString("HH:mm")))

            ElseIf logItem.ItemType = MyriadItemTypes.ValueTimeMarker Then
              line.SyncCode = "*"
              line.EventTypeOrID = ".."
              line.Title = String.Format(Localisation.My.Resources.GeneralResources.ValueTimeMarkerText, If(_ExportAsUtc, logItem.ReferenceDateTimeUtc.ToString("HH:mm"), logItem.ReferenceDateTimeUtc.ToLocalTime.ToString("HH:mm")))

            ElseIf logItem.ItemType = MyriadItemTypes.CommercialBreak AndAlso logItem.ItemStatus = LogItemStatusEnum.Bad Then
              line.SyncCode = "."
              line.EventTypeOrID = "TM"
              line.ScheduledTime = StationExportHelper.GetTimeString(logItem.ReferenceDateTimeUtc, _ExportAsUtc)
              line.Title = logItem.ReferenceDateTimeUtc.ToString("mm\:ss") & " Commercial Break"
              line.Artist = logItem.ItemSubTitle

            ElseIf (logItem.EffectiveItemType = MyriadItemTypes.VoiceBreak OrElse logItem.EffectiveItemType = MyriadItemTypes.Comment) Then
              line.EventTypeOrID = ".."
              line.Title = logItem.ItemTitle
              line.Artist = logItem.ItemSubTitle

            ElseIf MediaEngCoreShared.IsMyriadTypeMediaItem(logItem.EffectiveItemType, False) And logItem.ItemStatus <> LogItemStatusEnum.Good Then
              ' missing media item
              Continue For

            Else
              ' A prefix of up to 4 characters before a dash becomes the category: "@MUS-1234"
              ' gives sync code "@", category "MUS" and ID "1234". A dash at position 0 or a
              ' longer prefix leaves the ID whole.
              line.EventTypeOrID = StationExportHelper.GetMediaIdString(logItem, _MediaAsExtRef)

              If line.EventTypeOrID > "" And line.EventTypeOrID.IndexOf("-", StringComparison.InvariantCultureIgnoreCase) > 0 Then
                Dim parts = line.EventTypeOrID.Split({"-"c}, 2)
                If parts(0).Length <= 4 Then
                  line.Category = parts(0)
                  If line.Category.StartsWith("@", StringComparison.InvariantCultureIgnoreCase) Then
                    line.SyncCode = "@"
                    line.Category = line.Category.Substring(1)
                  ElseIf line.Category.StartsWith("*", StringComparison.InvariantCultureIgnoreCase) Then
                    line.SyncCode = "*"
                    line.Category = line.Category.Substring(1)
                  ElseIf line.Category.StartsWith("?", StringComparison.InvariantCultureIgnoreCase) Then
                    line.SyncCode = "?"
                    line.Category = line.Category.Substring(1)
                  ElseIf line.Category.StartsWith(".", StringComparison.InvariantCultureIgnoreCase) Then
                    line.SyncCode = "."
                    line.Category = line.Category.Substring(1)
                  End If
                  line.EventTypeOrID = parts(1)
                End If
              End If
              ' With no category and no "DA" in the ID, SON, LIN and MED prefixes are mapped:
              ' "SON123" becomes category MUS with ID "DA123".
              If line.Category = "" AndAlso line.EventTypeOrID.IndexOf("DA", StringComparison.InvariantCultureIgnoreCase) = -1 Then
                If line.EventTypeOrID.StartsWith("SON", StringComparison.InvariantCultureIgnoreCase) Then
                  line.Category = "MUS"
                  line.EventTypeOrID = "DA" & line.EventTypeOrID.Substring(3)
                ElseIf line.EventTypeOrID.StartsWith("LIN", StringComparison.InvariantCultureIgnoreCase) Then
                  line.Category = "JIN"
                  line.EventTypeOrID = "DA" & line.EventTypeOrID.Substring(3)
                ElseIf line.EventTypeOrID.StartsWith("MED", StringComparison.InvariantCultureIgnoreCase) Then
                  line.Category = "MED"
                  line.EventTypeOrID = "DA" & line.EventTypeOrID.Substring(3)
                End If
              End If

              line.Title = logItem.ItemTitle
              line.Artist = logItem.ItemSubTitle
              ' Only the minutes and seconds components are written, e.g. 3 min 25 s gives 03:25.
              line.Length = logItem.ActualLength.ToString("mm\:ss")
              If logItem?.MediaItem IsNot Nothing Then
                If logItem.MediaItem.Intro.HasLength Then
                  ' Whole seconds with at least two digits: 7.6 s gives "08".
                  line.Intro = logItem.MediaItem.Intro.Length.TotalSeconds.ToString("00")
                End If
                Select Case logItem.MediaItem.Ending
                  Case MediaEndingEnum.Fade, MediaEndingEnum.LiveFade, MediaEndingEnum.LongFade
                    line.EndingStyle = "F"
                  Case MediaEndingEnum.Cold
                    line.EndingStyle = "C"
                End Select
                If (logItem.MediaItem.FirstReleaseYear.HasValue) Then
                  line.Year = logItem.MediaItem.FirstReleaseYear.Value
                End If
              End If
            End If

            ' Only the first trivia note is used; line breaks become spaces so the note stays
            ' within one CSV record.
            Dim triviaNote = logItem.Notes.FirstOrDefault(Function(note) note.NoteType = NoteType.NotesTypeEnum.Trivia)
            If triviaNote IsNot Nothing AndAlso triviaNote.Notes > "" Then
              line.NoteTrivia = triviaNote.Notes.Replace(ControlChars.Cr, " ").Replace(ControlChars.Lf, " ").Trim
            End If
            csv.WriteRecord(line)
            csv.NextRecord()
          Next
        End Using
        Return sb.ToString
      End Using
    End Function

    Private Class WideOrbitEntryFields
      Public Property ScheduledTime As String
      Public Property SyncCode As String
      Public Property Category As String
      Public Property EventTypeOrID As String
      Public Property Title As String
      Public Property Artist As String
      Public Property [Length] As String
      Public Property Intro As String
      Public Property EndingStyle As String
      Public Property Year As Integer?
      Public Property NoteTrivia As String
    End Class
  End Class

  Public Class WideOrbitAfrStationExport
    Inherits StationExportBase

    Private ReadOnly _ExportSettings As WideOrbitAfrStationExportSettings
    Private _ExportType As StationExportTypeEnum = StationExportTypeEnum.WideOrbitAfrLogFile

    Public Overrides ReadOnly Property Settings As IStationExportSettings
      Get
        Return _ExportSettings
      End Get
    End Property

    Public Overrides ReadOnly Property ExportType As StationExportTypeEnum
      Get
        Return _ExportType
      End Get
    End Property

    ''' <summary>
    ''' This one flag sets both the filename times and the times written in the file; with no
    ''' location it is False.
    ''' </summary>
    Public Overrides Function ExportAsUtc() As Boolean
      Return If(_ExportSettings.LogFilesLocation?.UseUTCForFilenames, False)
    End Function

    Public Overrides Function RequiresAdditionalInfo() As LogItemAdditionalInfoEnum?
      ' GetFileContents copies ItemTitle and ItemSubTitle into every line.
      Return LogItemAdditionalInfoEnum.Title Or LogItemAdditionalInfoEnum.Artist
    End Function

    Protected Overrides Function GenerateTextContentsForGroupedItems(logItems As List(Of LogItem)) As StringResult
      Dim liveFile As New WideOrbitAfrLogFile(logItems, _ExportSettings.LogFilesLocation.MediaFieldIsExternalReference, ExportAsUtc)
      Return New StringResult(liveFile.GetFileContents)
    End Function

    ''' <summary>
    ''' No format gives one file for everything; a format with h or H gives one file per hour,
    ''' anything else one per day, so the default "yyMMdd" splits by day.
    ''' </summary>
    Protected Overrides Function GetSplitBy() As SplitByEnum
      Dim format As String = _ExportSettings?.LogFilesLocation?.FilenameFormat
      If (String.IsNullOrWhiteSpace(format)) Then
        Return SplitByEnum.AllInOne
      End If
      If (format.Contains("h") OrElse format.Contains("H")) Then
        Return SplitByEnum.Hours
      Else
        Return SplitByEnum.Days
      End If
    End Function

    Public Sub New(database As MyriadDatabase, settings As WideOrbitAfrStationExportSettings, progress As ProgressItem)
      MyBase.New(database, progress)
      _ExportSettings = settings
    End Sub

  End Class

End Namespace
