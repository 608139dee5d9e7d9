Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6

Namespace Connections.RES

''' <summary>
''' A log item sequence read or worked out by the log service, wrapped as a result.
''' </summary>
Public Class LogItemSequenceResult
    Inherits ObjectResult(Of LogItemSequence)

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(result As LogItemSequence)
        MyBase.New(result)
    End Sub

End Class

''' <summary>
''' One whole hour of log items to add to a station's log (ILog.AddHour), as replication sends it.
''' </summary>
Public Class AddLogHourParams
    Public Property StationId As Integer
    Public Property HourDateTimeUtc As Date
    Public Property LogItems As New List(Of LogItem)
    Public Property UpdateTiming As Boolean
    Public Property ActionLogNotes As String = ""
    Public Property AddToHistory As Boolean
    ''' <summary>
    ''' Keeps the hour's last-modified time from its hour-start item instead of now.
    ''' </summary>
    Public Property InhibitAutoUpdateLastModified As Boolean
End Class

End Namespace
