Imports System.Threading
Imports Prism.Commands

' The engine's commands on one of its active items, as the dashboard's item buttons call them,
' and the change of the item highlit in the views that follow this engine.
Partial Public Class QnxtAudioEngine

#Region "Highlit item"

    ''' <summary>
    ''' The highlit item changed: changedFromItem when an item, not a refresh, moved it;
    ''' windowRelative when the change applies only to the window that made it.
    ''' </summary>
    Public Event HighlitItemChanged(item As QaeLogItemViewModel, changedFromItem As Boolean, windowRelative As Boolean)

#End Region

#Region "Active item commands"

    Private _DumpItemCommand As DelegateCommand(Of QaeBaseItem)
    Private _RequestToPlayItemCommand As DelegateCommand(Of QaeBaseItem)
    Private _CueItemFullyCommand As DelegateCommand(Of QaeBaseItem)

    ''' <summary>
    ''' Stops an active item and takes it out of play; the engine goes on with the next.
    ''' </summary>
    Public ReadOnly Property DumpItemCommand As DelegateCommand(Of QaeBaseItem)
        Get
            If _DumpItemCommand Is Nothing Then
                _DumpItemCommand = New DelegateCommand(Of QaeBaseItem)(
                    Sub(item)
                        If item Is Nothing OrElse item.IsCompleted Then Return
                        item.Close()
                        item.SetItemCompleted()
                        Interlocked.Increment(_ItemsDumpedCount)
                    End Sub,
                    Function(item) item IsNot Nothing AndAlso Not item.IsCompleted AndAlso Not SegEditMode)
            End If
            Return _DumpItemCommand
        End Get
    End Property

    ''' <summary>
    ''' Asks the engine to play an active item that has not started.
    ''' </summary>
    Public ReadOnly Property RequestToPlayItemCommand As DelegateCommand(Of QaeBaseItem)
        Get
            If _RequestToPlayItemCommand Is Nothing Then
                _RequestToPlayItemCommand = New DelegateCommand(Of QaeBaseItem)(
                    Sub(item) item?.RequestToBePlayed(QaeGoReasonEnum.ManualGo),
                    Function(item) item IsNot Nothing AndAlso Not item.IsCompleted AndAlso item.HasStarted = QaeItemHasStartedEnum.NotStarted)
            End If
            Return _RequestToPlayItemCommand
        End Get
    End Property

    ''' <summary>
    ''' Cues an active item fully (media opened and ready to start at once).
    ''' </summary>
    Public ReadOnly Property CueItemFullyCommand As DelegateCommand(Of QaeBaseItem)
        Get
            If _CueItemFullyCommand Is Nothing Then
                _CueItemFullyCommand = New DelegateCommand(Of QaeBaseItem)(
                    Async Sub(item)
                        If item Is Nothing Then Return
                        Await item.CueAsync(QaeBaseItem.CueLevelEnum.FullyCued)
                    End Sub,
                    Function(item) item IsNot Nothing AndAlso Not item.IsCompleted AndAlso item.CueLevel <> QaeBaseItem.CueLevelEnum.FullyCued)
            End If
            Return _CueItemFullyCommand
        End Get
    End Property

#End Region

End Class
