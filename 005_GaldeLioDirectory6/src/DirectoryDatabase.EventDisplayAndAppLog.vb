' Builds display rows for stored events by attaching each event's application-area name and event
' name, and records application-load system events. The reader starts the area list and the event
' query together, then fetches event names per area only as each area first appears, caching them
' so each area is queried once. The logging overloads turn an assembly description into an
' executable name, with its directory when requested, and pass it to the string overload. That
' overload builds a successful system event, attributed to the current user when one is set, and
' stores it with AddEventAsync.
Imports System.ComponentModel
Imports System.IO
Imports GaldeLio.Common6

Partial Public Class DirectoryDatabase
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Never returns Nothing: if any step throws, the error is reported according to silentMode and
    ''' the rows built so far are returned, which may be none.
    ''' </summary>
    Public Async Function ReadEventsDisplayAsync(params As EventsSearchParams, silentMode As Boolean) As Task(Of List(Of EventItemViewModel))
        ___BRDebug.EnterMethod2(DebugMode.Database, "")
        Dim result As List(Of EventItemViewModel) = New List(Of EventItemViewModel)
        Try
            Try
                Dim t As List(Of Task) = New List(Of Task)()
                Dim foreignReferences As List(Of KeyValuePair(Of Integer, String)) = Nothing
                Dim events As List(Of EventItem) = Nothing
                ' Both tasks are started before either is awaited so the two reads overlap;
                ' WhenAll rethrows a failure from either into the inner Catch.
                Dim areasTask As Task(Of List(Of KeyValuePair(Of Integer, String))) = ReadRegisteredApplicationAreasAsync(silentMode)
                Dim eventsTask As Task(Of List(Of EventItem)) = ReadEventsAsync(params, silentMode)
                Await Task.WhenAll(areasTask, eventsTask)
                foreignReferences = areasTask.Result
                events = eventsTask.Result
                ' Cache keyed by area id, so for 100 events spread over 3 areas
                ' ReadRegisteredEventsAsync runs 3 times rather than 100.
                Dim areaEvents As New Dictionary(Of Integer, List(Of KeyValuePair(Of Integer, String)))
                For Each evt In events
                    Dim eventNames As List(Of KeyValuePair(Of Integer, String)) = Nothing

                    If Not areaEvents.TryGetValue(evt.ApplicationAreaId, eventNames) Then
                        eventNames = Await Me.ReadRegisteredEventsAsync(evt.ApplicationAreaId, silentMode)
                        ' A Nothing reply becomes an empty list so the area is still cached and
                        ' the name lookup below yields Nothing instead of throwing.
                        If eventNames Is Nothing Then eventNames = New List(Of KeyValuePair(Of Integer, String))()
                        areaEvents.Add(evt.ApplicationAreaId, eventNames)
                    End If
                    Dim evtItemVM = New EventItemViewModel() With {.EventItem = evt}
                    ' Linear search with FirstOrDefault: an id missing from the area list leaves
                    ' the name Nothing rather than failing the row.
                    evtItemVM.ApplicationAreaName = (From x In foreignReferences Where x.Key = evt.ApplicationAreaId Select x.Value).FirstOrDefault()
                    evtItemVM.EventName = (From x In eventNames Where x.Key = evt.EventId Select x.Value).FirstOrDefault()
                    result.Add(evtItemVM)
                Next
            Catch ex As Exception
                ___BRDebug.ReportError(My.Resources.DirectoryStringResources.ReadingUserEventsErrorText, ex, silentMode, False)
            End Try
        Finally
            ' Runs in Finally so the exit trace pairs with EnterMethod2 even when error reporting
            ' itself throws.
            ___BRDebug.ExitMethod2(DebugMode.Database, "")
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Logs the application load.
    ''' </summary>
    ''' <param name="theApplicationInfo">The application information.</param>
    <Obsolete("Use the LogApplicationLoadedAsync overload with writeAssemblyPath")>
    Public Async Sub LogApplicationLoadedAsync(theApplicationInfo As ApplicationServices.AssemblyInfo)
        ' As an Async Sub the caller cannot await this or observe its exceptions; it passes True
        ' so the directory is included.
        Await LogApplicationLoadedAsync(theApplicationInfo, True)
    End Sub

    Public Async Function LogApplicationLoadedAsync(theApplicationInfo As ApplicationServices.AssemblyInfo, writeAssemblyPath As Boolean) As Task
        ' A Nothing description logs nothing and completes without error.
        If theApplicationInfo IsNot Nothing Then
            Dim assemblyName As String = theApplicationInfo.AssemblyName + ".exe"
            ' Example: AssemblyName "Tool" in directory "Apps" gives "Tool.exe", or
            ' "Apps\Tool.exe" on Windows when the path is requested.
            If writeAssemblyPath = True Then assemblyName = System.IO.Path.Combine(theApplicationInfo.DirectoryPath, assemblyName)
            Await LogApplicationLoadedAsync(assemblyName, theApplicationInfo.ProductName, theApplicationInfo.Version)
        End If
    End Function

    ''' <summary>
    ''' The True argument makes any call to this overload a compile-time error.
    ''' </summary>
    <Obsolete("Use LogApplicationLoadedAsync overload with boolean param", True)>
    Public Async Function LogApplicationLoadedAsync(theApplicationInfo As ApplicationServices.AssemblyInfo, writeAssemblyPath As String) As Task
        If theApplicationInfo IsNot Nothing Then
            Dim assemblyName As String = theApplicationInfo.AssemblyName + ".exe"
            If writeAssemblyPath Then assemblyName = System.IO.Path.Combine(theApplicationInfo.DirectoryPath, assemblyName)
            Await LogApplicationLoadedAsync(assemblyName, theApplicationInfo.ProductName, theApplicationInfo.Version)
        End If
    End Function

    ''' <summary>
    ''' Logs the application closing.
    ''' </summary>
    ''' <param name="theApplicationInfo">The application information.</param>
    <Obsolete("Use the LogApplicationClosedAsync overload with writeAssemblyPath")>
    Public Async Sub LogApplicationClosedAsync(theApplicationInfo As ApplicationServices.AssemblyInfo)
        Await LogApplicationClosedAsync(theApplicationInfo, True)
    End Sub

    Public Async Function LogApplicationClosedAsync(theApplicationInfo As ApplicationServices.AssemblyInfo, writeAssemblyPath As String) As Task
        If theApplicationInfo IsNot Nothing Then
            Dim assemblyName As String = theApplicationInfo.AssemblyName + ".exe"
            If writeAssemblyPath Then assemblyName = System.IO.Path.Combine(theApplicationInfo.DirectoryPath, assemblyName)
            Await LogApplicationClosedAsync(assemblyName, theApplicationInfo.ProductName, theApplicationInfo.Version)
        End If
    End Function

    Public Async Function LogApplicationLoadedAsync(appName As String, appPath As String, applicationVersion As Version) As Task
        ___BRDebug.EnterMethod2(DebugMode.Database, "")
        ' Any blank name or path, or a missing version, ends with a traced reason and no event is
        ' written.
        If String.IsNullOrWhiteSpace(appName) OrElse String.IsNullOrWhiteSpace(appPath) OrElse applicationVersion Is Nothing Then
            ___BRDebug.ExitMethod2(DebugMode.Database, "parameters invalid")
            Return
        End If
        ' Notes take appName as the first format argument, the version text as the second and
        ' appPath as the third.
        Dim evt = New EventItem() With {.ApplicationAreaId = 201, .EventId = 10, .Notes = String.Format(My.Resources.DirectoryStringResources.AppLoadedEventText, appName, applicationVersion.ToString, appPath),
        .Status = DirectoryEventStatusEnum.Success, .IsSystemEvent = True}
        ' Without a current user the event is stored with no contact reference.
        If _CurrentUser IsNot Nothing Then evt.ContactReference = _CurrentUser.Reference
        ' If AddEventAsync throws, the exception reaches the caller and the exit trace below is
        ' skipped.
        Await AddEventAsync(evt)
        ___BRDebug.ExitMethod2(DebugMode.Database, "")
    End Function

End Class
