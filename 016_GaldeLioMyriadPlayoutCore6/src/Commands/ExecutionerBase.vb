Namespace Commands

    ''' <summary>
    ''' The outcome of a command run.
    ''' </summary>
    Public Class PerformResult
        Public Enum ResultEnum
            Success = 0
            Failed = 1
        End Enum

        Public Sub New()
        End Sub

        Public Sub New(result As ResultEnum, Optional message As String = "")
            Me.Result = result
            Me.Message = message
        End Sub

        Public Property Result As ResultEnum = ResultEnum.Failed
        Public Property Message As String = ""

        Public ReadOnly Property IsSuccess As Boolean
            Get
                Return Result = ResultEnum.Success
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Runs one command for a processor. A command that answers at once is Completed when the processor
    ''' hands it back; one that waits (a network reply) completes later and raises StatusChanged.
    ''' </summary>
    Public MustInherit Class ExecutionerBase
        Public Enum StatusEnum
            Waiting = 0
            Running = 1
            Completed = 2
        End Enum

        Public Class StatusEventArgs : Inherits EventArgs
            Public Sub New(status As StatusEnum)
                Me.Status = status
            End Sub
            Public ReadOnly Property Status As StatusEnum
        End Class

        Public Event StatusChanged(sender As ExecutionerBase, e As StatusEventArgs)

        Private _Status As StatusEnum = StatusEnum.Waiting
        Public Property Status As StatusEnum
            Get
                Return _Status
            End Get
            Protected Set(value As StatusEnum)
                If _Status <> value Then
                    _Status = value
                    RaiseEvent StatusChanged(Me, New StatusEventArgs(value))
                End If
            End Set
        End Property

        Public Property Result As New PerformResult

        Public Property Source As ProcessorBase.CommandSourceEnum
        Public Property Reference As Integer
        Public Property CommandText As String

        ''' <summary>
        ''' Records the result first, so that a StatusChanged handler reads it.
        ''' </summary>
        Protected Sub Complete(result As PerformResult)
            Me.Result = If(result, New PerformResult)
            Status = StatusEnum.Completed
        End Sub
    End Class

End Namespace
