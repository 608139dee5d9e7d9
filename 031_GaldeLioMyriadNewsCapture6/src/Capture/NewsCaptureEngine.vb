Imports System.Collections.ObjectModel
Imports System.Windows.Threading
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadNewsDatabaseCore6.Capture
Imports GaldeLio.MyriadNewsDatabaseCore6.Database
Imports GaldeLio.MyriadNewsDatabaseCore6.Sources

Namespace Capture

    ''' <summary>
    ''' Runs the capture of one news database: reads its news sources, starts each of them (each
    ''' enabled source then checks for new stories and audio on its own interval), logs what they
    ''' capture, and stops them when the program shuts down.
    ''' </summary>
    Public Class NewsCaptureEngine

        Public Sub New(context As NewsCaptureContext)
            Me.Context = context
        End Sub

        Public ReadOnly Property Context As NewsCaptureContext
        Public Property Settings As CaptureSettings
        Public Property Dispatcher As Dispatcher

        ''' <summary>
        ''' The program's log, with the lines of every source.
        ''' </summary>
        Public ReadOnly Property SharedLogging As New AppLog(True)

        Public ReadOnly Property Sources As New ObservableCollection(Of NewsSource)

        ''' <summary>
        ''' Reads the news database's settings and its sources; sources read before are stopped and
        ''' replaced.
        ''' </summary>
        Public Async Function LoadSettingsAsync(newsDatabase As NewsDatabase, silentMode As Boolean) As Task
            Await StopSourcesAsync()
            Await newsDatabase.ReadDatabaseSettingsAsync()
            Dim read = Await newsDatabase.ReadNewsSourcesAsync(Context.SharedSettings?.LocationId, silentMode)
            InvokeOnDispatcher(Sub()
                                   Sources.Clear()
                                   For Each source In read
                                       Sources.Add(source)
                                   Next
                               End Sub)
            For Each source In read
                AddHandler source.LogAdded, AddressOf Source_LogAdded
            Next
            SharedLogging.Add(AppLogItemStruct.SourceTypeEnum.General, $"Read {read.Count} news sources from '{newsDatabase.DatabaseName}'")
        End Function

        ''' <summary>
        ''' Starts every source; the enabled ones begin checking at once.
        ''' </summary>
        Public Async Function StartupAsync() As Task
            For Each source In Sources.ToList
                Try
                    Await source.StartAsync()
                Catch ex As Exception
                    SharedLogging.Add(AppLogItemStruct.SourceTypeEnum.General, source.Name, $"Could not start: {ex.Message}")
                End Try
            Next
        End Function

        Public Async Function ShutdownAsync() As Task
            Await StopSourcesAsync()
        End Function

        Private Async Function StopSourcesAsync() As Task
            For Each source In Sources.ToList
                Try
                    Await source.StopAsync()
                Catch ex As Exception
                    ___BRDebug.AppendException2(ex)
                End Try
                RemoveHandler source.LogAdded, AddressOf Source_LogAdded
                source.Dispose()
            Next
        End Function

        Private Sub Source_LogAdded(sender As NewsSource, message As String)
            SharedLogging.Add(AppLogItemStruct.SourceTypeEnum.General, sender.Name, message)
        End Sub

        Private Sub InvokeOnDispatcher(action As Action)
            If Dispatcher Is Nothing OrElse Dispatcher.CheckAccess Then
                action()
            Else
                Dispatcher.Invoke(action)
            End If
        End Sub

    End Class

End Namespace
