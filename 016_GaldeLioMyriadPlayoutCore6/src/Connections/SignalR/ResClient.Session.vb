Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6.Connections.Responses
Imports GaldeLio.MyriadCore6.CoreClasses

Namespace Connections.SignalR

Partial Public Class ResClient

    ''' <summary>
    ''' The Remote Edit Server's version as it reports it (ApplicationGetVersion) once connected.
    ''' </summary>
    Public Property ResApplicationVersion As RemoteApplicationVersion

    ''' <summary>
    ''' Reads the server's version as the connection starts, so calls that depend on it pick the form
    ''' the server knows. A server that reports none is still connected to.
    ''' </summary>
    Protected Overrides Async Function DoConnectionStartedWorkAsync(silentMode As Boolean) As Task(Of ConnectResultEnum)
        Try
            Dim result = Await _HubProxy.Invoke(Of ObjectResult(Of RemoteApplicationVersion))("ApplicationGetVersion")
            ResApplicationVersion = result?.Result
            If ResApplicationVersion IsNot Nothing Then
                RemoteApplicationVersion = New ApplicationVersion With {.AssemblyVersion = ResApplicationVersion.GetAssemblyVersion(),
                                                                        .FileVersion = ResApplicationVersion.FileVersion,
                                                                        .InformationVersion = ResApplicationVersion.InformationVersion}
            End If
        Catch ex As Exception
            ___BRDebug.ReportError("reading the Remote Edit Server's version", ex, True, False)
        End Try
        Return ConnectResultEnum.Ok
    End Function

    ''' <summary>
    ''' Connects to the server at the address given, for whichever station was last asked for.
    ''' </summary>
    Public Function ConnectAsync(serverAddress As String, silentMode As Boolean) As Task(Of EnumResult(Of ConnectResultEnum))
        Return ConnectInternalAsync(serverAddress, silentMode)
    End Function

    ''' <summary>
    ''' The files of a media item on the server, with those of its sub-folders when asked.
    ''' </summary>
    Private Async Function ReadMediaItemFiles(mediaId As Integer, includeSubFolders As Boolean) As Task(Of ObjectResult(Of List(Of String)))
        If _HubProxy Is Nothing Then
            Return New ObjectResult(Of List(Of String)) With {.FailMessage = My.Resources.GeneralResources.NotConnectedText}
        End If
        Try
            Return Await _HubProxy.Invoke(Of ObjectResult(Of List(Of String)))("ReadMediaItemFiles", mediaId, includeSubFolders)
        Catch ex As Exception
            Return New ObjectResult(Of List(Of String))(ex)
        End Try
    End Function

End Class

End Namespace
