Imports GaldeLio.MyriadCore6

Namespace StationExports.EncoDAD
    ''' <summary>
    ''' The log that EncoDADStationExport writes, in plain form: a comma between the columns of each
    ''' good media item.
    ''' </summary>
    Friend Class EncoDADLogFileTemplate
        Private ReadOnly _LogItems As List(Of LogItem)
        Private ReadOnly _MediaAsExtRef As Boolean
        Private ReadOnly _ExportAsUtc As Boolean

        Public Sub New(logItems As List(Of LogItem), mediaAsExtRef As Boolean, exportAsUtc As Boolean)
            _LogItems = logItems
            _MediaAsExtRef = mediaAsExtRef
            _ExportAsUtc = exportAsUtc
        End Sub

        Public Function TransformText() As String
            Return GetPlainLogFileContents(_LogItems, _MediaAsExtRef, _ExportAsUtc, ",")
        End Function
    End Class
End Namespace
