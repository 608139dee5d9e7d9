''' <summary>
''' Contract for a multitrack export format: it validates each item's audio and writes the tracks to
''' one output file.
''' </summary>
Public Interface IMultiTrackExportProvider
    ReadOnly Property Description As String
    Property Exporter As MultiTrackExport
    Property Progress As GaldeLio.Common6.ProgressClass
    Property SessionTitle As String
    Sub ValidateAudioFormat(track As MultitrackItem)
    Sub CreateOutputFile(filename As String, tracks As List(Of MultiTrackTrack))
End Interface
