''' <summary>
''' One task run's state. Items are guarded by a lock, and history uses a concurrent queue.
''' </summary>
Public NotInheritable Class EventHistoryContext
    Public Property TaskId As Integer?
    Public Property RunId As Integer?
    Public Property TaskName As String
    Public Property StartedUtc As Date

    Private Shared ReadOnly _RandomLock As New Object
    Private Shared ReadOnly _Random As New Random
    Private ReadOnly _ItemsLock As New Object
    ''' <summary>
    ''' Contains local caller-supplied parameters that are locally stored within the task.
    ''' </summary>
    Private ReadOnly _Items As Dictionary(Of String, Object)
    Public ReadOnly Property Items As IReadOnlyDictionary(Of String, Object)
        Get
            ' Snapshot copy taken under the lock, so callers can read while items keep changing.
            SyncLock _ItemsLock
                Return New Dictionary(Of String, Object)(_Items, StringComparer.OrdinalIgnoreCase)
            End SyncLock
        End Get
    End Property
    Private ReadOnly _History As New Concurrent.ConcurrentQueue(Of String)
    Public ReadOnly Property History As IEnumerable(Of String)
        Get
            ' Snapshot copy, so callers can enumerate while messages keep arriving.
            Return _History.ToArray()
        End Get
    End Property
    Public Sub AddHistory(ByVal message As String)
        _History.Enqueue(message)
    End Sub

    Public Sub New(ByVal taskId As Integer, ByVal taskName As String, Optional ByVal runId As Integer? = Nothing)
        Me.TaskId = taskId
        Me.TaskName = taskName
        Me.RunId = runId
        StartedUtc = Date.UtcNow
        ' Keys ignore case, so "Key" and "key" name the same item.
        _Items = New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
    End Sub

    Public Sub SetItem(key As String, value As Object)
        SyncLock _ItemsLock
            _Items(key) = value
        End SyncLock
    End Sub
    Public Function TryGetItem(Of T)(key As String, ByRef value As T) As Boolean
        Dim obj As Object = Nothing
        SyncLock _ItemsLock
            If Not _Items.TryGetValue(key, obj) Then
                value = Nothing
                Return False
            End If
        End SyncLock

        ' A stored Nothing or a value of another type gives False and the default value.
        If TypeOf obj Is T Then
            value = CType(obj, T)
            Return True
        End If

        value = Nothing
        Return False
    End Function

    ''' <summary>
    ''' Generates a new unique identifier for a currently active task. Returns the new Run ID associated with this context.
    ''' </summary>
    Public Function GenerateRunId() As Integer
        ' The shared Random is not thread-safe, so every draw takes this lock.
        SyncLock _RandomLock
            ' The upper bound is exclusive, so the result lies in 1 to Integer.MaxValue - 1.
            ' It replaces any existing RunId.
            Me.RunId = _Random.Next(1, Integer.MaxValue)
        End SyncLock
        Return RunId.Value
    End Function

End Class
