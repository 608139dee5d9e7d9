' Routes split-break requests from the manager to the players in _SplitPlayers and reports
' outcomes through events. Break-length reads take one of two paths. With no local splits, the
' first remote split master that has a connection is asked to read the lengths in the background,
' and any event comes later from that connection. Otherwise the lengths are read here and
' SplitBreaksInformation is raised before returning. Play, cue and dump calls record a telemetry
' event through _Watcher, start the same call on every player at once, wait for all of them, and
' succeed if at least one player reports True.
Imports GaldeLio.Common6
Imports GaldeLio.IlmClient
Imports GaldeLio.MyriadCore6.Splits
Imports GaldeLio.MyriadPlayoutCore6.Connections
Imports GaldeLio.MyriadPlayoutCore6.Connections.MyriadNetwork

Namespace Splits
Partial Public Class SplitManager
    Inherits MyriadPlayoutCore6.Connections.MyriadConnectionBase
    Implements ISplitManager

    ''' <summary>
    ''' Asks the local SplitMasters/remote MyriadPlayouts to read the Split Break lengths and return via an event.
    ''' </summary>
    ''' <param name="breakDates">Break dates requested</param>
    ''' <returns>False if no Break Dates object was given.
    ''' Otherwise True; the SplitBreaksInformation event is raised here for local splits, or later by the remote connection.</returns>
    Public Async Function RequestSplitBreakLengthsAsync(breakDates As List(Of DateTime)) As Task(Of Boolean) Implements ISplitManager.RequestSplitBreakLengthsAsync

        ___BRDebug.EnterMethod2(DebugMode.SplitBreakRequests, "", "RequestSplitBreakLengthsAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadPlayoutCore6\Splits\SplitManager.vb", 942)

        ' A missing list is the only case reported as False. An empty list returns True straight
        ' away, with no read and no event.
        If breakDates Is Nothing Then
            ___BRDebug.ExitMethod2(DebugMode.SplitBreakRequests, "No Break Dates object", "RequestSplitBreakLengthsAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadPlayoutCore6\Splits\SplitManager.vb", 945)
            Return False
        End If
        If breakDates.Count = 0 Then
            ___BRDebug.ExitMethod2(DebugMode.SplitBreakRequests, "No Break Dates requested", "RequestSplitBreakLengthsAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadPlayoutCore6\Splits\SplitManager.vb", 950)
            Return True
        End If
        ' When no local split exists, the read goes to a remote split master instead. True is
        ' returned as soon as the request is started. If no player is a RemoteSplitMaster with a
        ' connection, nothing is sent and no event follows, yet True is still returned.
        If Not HasAnyLocalSplits Then
            For Each split As SplitPlayerBase In _SplitPlayers
                If TypeOf split Is RemoteSplitMaster Then
                    Dim rsplit As RemoteSplitMaster = CType(split, RemoteSplitMaster)
                    If rsplit.RemoteSplitMasterConnection IsNot Nothing Then
                        ' The remote read is started on the thread pool and not awaited, so the
                        ' caller is not held up by the remote round trip.
                        Task.Run(Async Function()
                                     Dim br As SplitBreaksInformationDataTransfer = Await rsplit.RemoteSplitMasterConnection.ReadSplitBreakLengthsAsync(breakDates)
                                 End Function)
                        Exit For ' ReadSplitBreakLengthsAsync handles all split breaks
                    End If
                End If
            Next
            ___BRDebug.ExitMethod2(DebugMode.SplitBreakRequests, "Success - async requested from remote splits", "RequestSplitBreakLengthsAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadPlayoutCore6\Splits\SplitManager.vb", 981)
            Return True
        End If
        ' With local splits present, the lengths come from this class's
        ' ReadSplitBreakLengthsAsync. Handlers of SplitBreaksInformation then run synchronously
        ' before the method returns.
        Dim breaks As List(Of SplitBreak) = Await ReadSplitBreakLengthsAsync(breakDates)
        Dim args As New SplitBreakInfoEventArgs With {.BreakInfos = breaks}
        RaiseEvent SplitBreaksInformation(Me, args)
        ___BRDebug.ExitMethod2(DebugMode.SplitBreakRequests, "Success following fresh ReadSplitBreakLengths", "RequestSplitBreakLengthsAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadPlayoutCore6\Splits\SplitManager.vb", 991)
        Return True
    End Function

    Public Async Function PlaySplitBreakAsync(breakDateUtc As Date, reference As Integer) As Task(Of Boolean) Implements ISplitManager.PlaySplitBreakAsync
        ___BRDebug.EnterMethod2(DebugMode.SplitBreakActions, $"breakDateUtc:{breakDateUtc}, reference:{reference}", "PlaySplitBreakAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadPlayoutCore6\Splits\SplitManager.vb", 1040)
        Dim _details As New Dictionary(Of String, String) From {{"breakDateUtc", CStr(breakDateUtc)}}
        ' In Visual Basic, CInt(True) is -1. A connected manager therefore logs isConnected as
        ' -1.0, and a disconnected one logs 0.0.
        Dim _values As New Dictionary(Of String, Double) From {{"isConnected", CInt(IsConnected)}}
        _Watcher.TrackEvent("PlaySplitBreak", _details, _values)
        ' Select is lazy, and ToList starts every player's call exactly once and keeps those
        ' tasks. Without it, the Any below would enumerate the query again and issue a second
        ' round of play calls.
        Dim tasks = _SplitPlayers.Select(Function(s) s.PlaySplitBreakAsync(breakDateUtc, reference)).ToList
        ' If any player's task faults, awaiting WhenAll rethrows that exception here. No result is
        ' returned and no notification is raised.
        Await Task.WhenAll(tasks)
        ' After WhenAll succeeds, every task is complete, so this acts as an OR of the players'
        ' results. For example, False, True, False gives True. With no players the list is empty
        ' and the result is False.
        Dim result As Boolean = tasks.Any(Function(t) t.IsCompleted AndAlso t.Result)
        ' Playing is announced only when at least one player accepted the break.
        If result Then RaiseEvent SplitBreakNotification(Me, New SplitBreakNotificationEventArgs(ISplitManager.NotificationTypeEnum.Playing, breakDateUtc))
        ___BRDebug.ExitMethod2(DebugMode.SplitBreakActions, $"Result:{result}", "PlaySplitBreakAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadPlayoutCore6\Splits\SplitManager.vb", 1055)
        Return result
    End Function

    Public Async Function CueSplitBreakAsync(breakDateUtc As Date, reference As Integer) As Task(Of Boolean) Implements ISplitManager.CueSplitBreakAsync
        ___BRDebug.EnterMethod2(DebugMode.SplitBreakActions, $"breakDateUtc:{breakDateUtc}, reference:{reference}", "CueSplitBreakAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadPlayoutCore6\Splits\SplitManager.vb", 1061)
        Dim _details As New Dictionary(Of String, String) From {{"breakDateUtc", CStr(breakDateUtc)}}
        Dim _values As New Dictionary(Of String, Double) From {{"isConnected", CInt(IsConnected)}}
        _Watcher.TrackEvent("CueSplitBreak", _details, _values)
        Dim tasks = _SplitPlayers.Select(Function(s) s.CueSplitBreakAsync(breakDateUtc, reference)).ToList
        Await Task.WhenAll(tasks)
        Dim result As Boolean = tasks.Any(Function(t) t.IsCompleted AndAlso t.Result)
        ' A successful cue is announced as Opened rather than Playing, and it carries the same
        ' break time.
        If result Then RaiseEvent SplitBreakNotification(Me, New SplitBreakNotificationEventArgs(ISplitManager.NotificationTypeEnum.Opened, breakDateUtc))
        ___BRDebug.ExitMethod2(DebugMode.SplitBreakActions, $"Result:{result}", "CueSplitBreakAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadPlayoutCore6\Splits\SplitManager.vb", 1084)
        Return result
    End Function

    Public Async Function DumpSplitBreakAsync(breakDateUtc As Date, reference As Integer) As Task(Of Boolean) Implements ISplitManager.DumpSplitBreakAsync
        ___BRDebug.EnterMethod2(DebugMode.SplitBreakActions, $"breakDateUtc:{breakDateUtc}, reference:{reference}", "DumpSplitBreakAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadPlayoutCore6\Splits\SplitManager.vb", 1090)
        Dim _details As New Dictionary(Of String, String) From {{"breakDateUtc", CStr(breakDateUtc)}}
        Dim _values As New Dictionary(Of String, Double) From {{"isConnected", CInt(IsConnected)}}
        _Watcher.TrackEvent("DumpSplitBreak", _details, _values)
        ' The dump uses the same fan-out and OR rule as play and cue, but raises no notification
        ' on success.
        Dim tasks = _SplitPlayers.Select(Function(s) s.DumpSplitBreakAsync(breakDateUtc, reference)).ToList
        Await Task.WhenAll(tasks)
        Dim result As Boolean = tasks.Any(Function(t) t.IsCompleted AndAlso t.Result)
        ___BRDebug.ExitMethod2(DebugMode.SplitBreakActions, $"Result:{result}", "DumpSplitBreakAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadPlayoutCore6\Splits\SplitManager.vb", 1110)
        Return result
    End Function

    Public Async Function DumpAllSplitBreaksAsync() As Task(Of Boolean) Implements ISplitManager.DumpAllSplitBreaksAsync
        ___BRDebug.EnterMethod2(DebugMode.SplitBreakActions, "", "DumpAllSplitBreaksAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadPlayoutCore6\Splits\SplitManager.vb", 1115)
        Dim _values As New Dictionary(Of String, Double) From {{"isConnected", CInt(IsConnected)}}
        ' No details dictionary is sent for a dump of all breaks, because there is no single break
        ' time to record.
        _Watcher.TrackEvent("DumpAllSplitBreaks", Nothing, _values)
        Dim tasks = _SplitPlayers.Select(Function(s) s.DumpAllSplitBreaksAsync()).ToList
        Await Task.WhenAll(tasks)
        ' The result is True if any player dumped its breaks. Faults surface from the awaited
        ' WhenAll above, as in the other actions.
        Dim result As Boolean = tasks.Any(Function(t) t.IsCompleted AndAlso t.Result)
        ___BRDebug.ExitMethod2(DebugMode.SplitBreakActions, $"Result:{result}", "DumpAllSplitBreaksAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadPlayoutCore6\Splits\SplitManager.vb", 1126)
        Return result
    End Function

End Class
End Namespace
