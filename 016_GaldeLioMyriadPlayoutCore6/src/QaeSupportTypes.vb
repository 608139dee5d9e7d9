Imports GaldeLio.MyriadDatabaseCore6

''' <summary>
''' The items that auto-trim may drop, in runs of neighbouring droppable items.
''' </summary>
Public Class Qae_AllDroppableRuns

    Public ReadOnly Property Runs As New List(Of QAE_DroppableRun)

    Public Function GetTotalItemCount() As Integer
        Return Runs.Where(Function(r) r IsNot Nothing).Sum(Function(r) r.Items.Count)
    End Function

    Public Function GetHighestUnImportanceValue() As Integer
        Dim items = Runs.Where(Function(r) r IsNot Nothing).SelectMany(Function(r) r.Items).ToList()
        If items.Count = 0 Then Return 0
        Return items.Max(Function(i) i.UnImportance)
    End Function

    ''' <summary>
    ''' The runs holding at least one item of the given unimportance, in run order.
    ''' </summary>
    Public Function GetAllRunsWithUnImportance(unImportance As Integer) As List(Of QAE_DroppableRun)
        Return Runs.Where(Function(r) r IsNot Nothing AndAlso r.Items.Any(Function(i) i.UnImportance = unImportance)).ToList()
    End Function

End Class

''' <summary>
''' Neighbouring droppable items, with the link that leads into them.
''' </summary>
Public Class QAE_DroppableRun

    Public ReadOnly Property Items As New List(Of QAE_DroppableRunItem)
    Public Property LinkPreRollItem As LogItemTiming
    ''' <summary>
    ''' Seconds of the link into the run.
    ''' </summary>
    Public Property LinkPreRollLength As Single

    ''' <summary>
    ''' Seconds that dropping the item saves; 0 for an item not in the run.
    ''' </summary>
    Public Function GetItemImpactLength(logReference As Integer) As Single
        Dim item = Items.FirstOrDefault(Function(i) i.LogReference = logReference)
        If item Is Nothing Then Return 0
        Return item.MainLength
    End Function

End Class

Public Class QAE_DroppableRunItem

    Public Property LogReference As Integer
    Public Property Flags As LogItemFlagsEnum
    ''' <summary>
    ''' Seconds of the item that dropping it removes.
    ''' </summary>
    Public Property MainLength As Single
    Public Property PlayRate As Single = 1
    ''' <summary>
    ''' Higher values are dropped first.
    ''' </summary>
    Public Property UnImportance As Integer

    Public Overrides Function ToString() As String
        Return $"LogReference:{LogReference},MainLength:{MainLength},PlayRate:{PlayRate},UnImportance:{UnImportance}"
    End Function

End Class

''' <summary>
''' An item queued to be marked done in the log once its end is confirmed.
''' </summary>
Public Structure QAE_MARK_ITEM_DONE
    Public Item As QaeBaseItem
    Public QueuedDateTimeUtc As Date
End Structure

''' <summary>
''' An AI voice link being rendered for a log item.
''' </summary>
Public Class AiRenderTask
    Public Property LogReference As Integer
    Public Property RenderTask As Task(Of Boolean)
    Public Property Cancellation As New Threading.CancellationTokenSource
End Class

''' <summary>
''' Playback of the log handed to the engine at another location.
''' </summary>
Public Class SmartTransfer
    Public Event Cancelled As EventHandler

    Public Sub New(destinationLocationId As Integer)
        Me.DestinationLocationId = destinationLocationId
    End Sub

    Public ReadOnly Property DestinationLocationId As Integer
    Public Property IsCancelled As Boolean

    Public Sub Cancel()
        If IsCancelled Then Return
        IsCancelled = True
        RaiseEvent Cancelled(Me, EventArgs.Empty)
    End Sub
End Class
