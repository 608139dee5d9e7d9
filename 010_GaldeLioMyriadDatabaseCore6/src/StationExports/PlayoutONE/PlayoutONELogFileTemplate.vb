Imports GaldeLio.MyriadCore6

Namespace StationExports.PlayoutONE
    ''' <summary>
    ''' The music log that PlayoutONEStationExport writes, in plain form: a tab between the
    ''' columns of each good media item.
    ''' </summary>
    Friend Class PlayoutONELogFileTemplate
        Private ReadOnly _LogItems As List(Of LogItem)
        Private ReadOnly _MediaAsExtRef As Boolean
        Private ReadOnly _ExportAsUtc As Boolean

        Public Sub New(stationSettings As StationSettings, logItems As List(Of LogItem), mediaAsExtRef As Boolean, exportAsUtc As Boolean)
            _LogItems = logItems
            _MediaAsExtRef = mediaAsExtRef
            _ExportAsUtc = exportAsUtc
        End Sub

        Public Function TransformText() As String
            Return GetPlainLogFileContents(_LogItems, _MediaAsExtRef, _ExportAsUtc, ControlChars.Tab)
        End Function
    End Class
End Namespace
