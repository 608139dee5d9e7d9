''' <summary>
''' Fills open request slots in a station's shared playout log with listener requests over a span of
''' hours. DoPrepareWorkAsync must run first: it stores and checks the parameters, resolves the log
''' hour date and marks the task Prepared. DoTaskWorkAsync then opens the log and reads the items
''' for the hour range. It asks the log to fill each unfulfilled request position, then recalculates
''' times for the items that changed, and ends as Finished or Faulted. The nested parameters class
''' carries the station, hour count and lock flag, and StationId reads from it.
''' </summary>
Public Class UpdateLogWithListenerRequestsMyriadTask

    Inherits MyriadTasks.MyriadStationTaskBase

    ''' <summary>
    ''' Parameters for this task, with the log hour start coming from the base class; each setter
    ''' raises a change notification only when the value actually differs.
    ''' </summary>
    Public Class UpdateLogWithListenerRequestsTaskParams

        Inherits MyriadTasks.MyriadTaskParamsWithLogHourDate
        Private _StationId As Integer


        Public Sub New()

        End Sub


        ''' <summary>
        ''' Defaults to one, so unless changed the task covers only the starting hour.
        ''' </summary>
        Private _NumberOfHours As Integer = 1

        Public Property StationId() As Integer
            Get
                Return _StationId
            End Get
            Set(ByVal value As Integer)
                If Not _StationId.Equals(value) Then
                    _StationId = value
                    NotifyPropertyChanged("StationId")
                End If
            End Set
        End Property


        Public Property NumberOfHours() As Integer
            Get
                Return _NumberOfHours
            End Get
            Set(ByVal value As Integer)
                If Not _NumberOfHours.Equals(value) Then
                    _NumberOfHours = value
                    NotifyPropertyChanged("NumberOfHours")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Passed unchanged to UpdateItemWithListenerRequestAsync for every candidate request slot.
        ''' </summary>
        Private _LockSlotIfNoRequestFound As Boolean


        Public Property LockSlotIfNoRequestFound() As Boolean
            Get
                Return _LockSlotIfNoRequestFound
            End Get
            Set(ByVal value As Boolean)
                If Not _LockSlotIfNoRequestFound.Equals(value) Then
                    _LockSlotIfNoRequestFound = value
                    NotifyPropertyChanged("LockSlotIfNoRequestFound")
                End If
            End Set
        End Property

    End Class

    <Obsolete("Should you be using the overload that takes a database object?")>
    Public Sub New()
        MyBase.New()
        Title = My.Resources.TaskResources.UpdateLogWithListenerRequestsTaskTitleText
        CanBeCancelled = False
    End Sub

    Public Sub New(ByVal creator As MyriadUser, ByVal database As MyriadDatabase, ByVal directory As Directory6.DirectoryDatabase)
        MyBase.New(creator, database, directory)
        Title = My.Resources.TaskResources.UpdateLogWithListenerRequestsTaskTitleText
        CanBeCancelled = False
    End Sub

    Private _MyriadLog As MyriadLog

    Private _Params As UpdateLogWithListenerRequestsTaskParams


    Public Overrides Property Params() As MyriadTasks.MyriadTaskParamsBase
        Get
            Return _Params
        End Get
        Set(ByVal value As MyriadTasks.MyriadTaskParamsBase)
            ' DirectCast throws if a params object of another type is assigned, so only this
            ' task's parameter class can be stored.
            If _Params Is Nothing OrElse Not _Params.Equals(value) Then
                _Params = DirectCast(value, UpdateLogWithListenerRequestsTaskParams)
                NotifyPropertyChanged("Params")
            End If
        End Set
    End Property


    Public Overrides ReadOnly Property StationId() As Integer
        Get
            ' Returns -1 while no parameters have been assigned.
            If _Params IsNot Nothing Then
                Return _Params.StationId
            Else
                Return -1
            End If
        End Get
    End Property


    Protected Overrides Sub PopulateMetrics(props As Dictionary(Of String, String), metrics As Dictionary(Of String, Double))
        ' Relies on _Params having been set, as DoPrepareWorkAsync or the Params setter does.
        metrics("NumberOfHours") = _Params.NumberOfHours
    End Sub


    Protected Overrides Sub OnProgressCaptionChanged(sender As Object, e As String)
        ' Progress captions reported through the base class are shown as the task's subtitle.
        SubTitle = e
    End Sub


    Protected Overrides Async Function DoTaskWorkAsync() As Task(Of Common6.BooleanResult)
        SetStatus(MyriadTasks.MyriadTaskBase.TaskStatusEnum.Running)
        Using methodLogger As New MethodLogger(Me, 100)
            Dim retVal As Common6.BooleanResult = Nothing

            Try

                SubTitle = My.Resources.TaskResources.MixingLogEllipsisText

                _MyriadLog = MyriadDatabase.GetSharedPlayoutLog(StationId, True)

                ' A missing log ends the task at once as Faulted, with the subtitle cleared and
                ' the failure stored as the task result.
                If _MyriadLog Is Nothing Then
                    retVal = New Common6.BooleanResult(False, My.Resources.TaskResources.CouldNotOpenLogText)
                    SubTitle = Nothing
                    TaskResult = retVal
                    SetStatus(MyriadTasks.MyriadTaskBase.TaskStatusEnum.Faulted)
                    Return retVal
                End If


                ' The range runs from the start hour to one second before the end, so
                ' NumberOfHours never reaches into the next hour. For example, a start of 10:00
                ' with 3 hours gives a last sequence at 12:59:59. Items are then read from the
                ' hour-start index of 10:00 to the last index of 12:59:59.
                Dim rangeFirstSeq As New LogItemSequence(_Params.LogHourStartUtc)
                Dim rangeLastSeq As LogItemSequence

                rangeLastSeq = New LogItemSequence(_Params.LogHourStartUtc.AddHours(_Params.NumberOfHours).AddSeconds(-1))

                Dim items As LogItems
                items = _MyriadLog.ReadItems(MyriadLog.GetSequencesHourStartIndex(rangeFirstSeq.SequenceBase),
                                         MyriadLog.GetSequencesLastIndex(rangeLastSeq.SequenceBase),
                                         MyriadCore6.LogItemAdditionalInfoEnum.None, "", True)

                ' An empty read counts as a failure rather than a successful run that changed
                ' nothing.
                If items Is Nothing OrElse Not items.Any Then
                    retVal = New Common6.BooleanResult(False, My.Resources.TaskResources.NoLogItemsCouldBeReadForSpecifiedTimeText)
                Else
                    ' Keyed on SequenceBase, so items sharing a base are retimed only once, using
                    ' the last sequence stored.
                    Dim updatedItems As New Dictionary(Of Integer, LogItemSequence)()

                    For Each item In items
                        ' AndAlso short-circuits, so the update is awaited only for unfulfilled
                        ' request positions. The updates run one after another in log order, and
                        ' only successful ones are recorded.
                        If item.ItemType = MyriadCore6.MyriadItemTypes.Request AndAlso
                        item.IsRequestPosition AndAlso
                        Not item.IsRequestFulfilled AndAlso
                        Common6.CommonMethods.IsSuccess(Await _MyriadLog.UpdateItemWithListenerRequestAsync(item, _Params.LockSlotIfNoRequestFound, True)) Then
                            updatedItems(item.SequenceBase) = item.ItemSequence
                        End If
                    Next

                    If updatedItems.Any Then
                        ' Times are recalculated only after all the fills are done, once for each
                        ' recorded sequence.
                        For Each itemSequence In updatedItems.Values
                            _MyriadLog.ItemEditedUpdateTimes(itemSequence, MyriadCore6.MyriadItemTypes.Request, False, True, True)
                        Next
                    End If


                    ' Success is reported even when no request slot was filled.
                    retVal = New Common6.BooleanResult(True)
                End If

                SubTitle = Nothing

                TaskResult = retVal

                If retVal.Result Then
                    SetStatus(MyriadTasks.MyriadTaskBase.TaskStatusEnum.Finished)
                Else
                    SetStatus(MyriadTasks.MyriadTaskBase.TaskStatusEnum.Faulted)
                End If
            Catch ex As Exception
                ' An exception is stored as the task result, recorded on the status, and returned
                ' as a failed result.
                TaskResult = New Common6.IntegerResult(0, ex)
                SetStatusWithException(MyriadTasks.MyriadTaskBase.TaskStatusEnum.Faulted, ex)
                Return New Common6.BooleanResult(False, ex)
            End Try

            Return retVal
        End Using
    End Function


    Protected Overrides Async Function DoPrepareWorkAsync(params As MyriadTasks.MyriadTaskParamsBase) As Task(Of Common6.BooleanResult)
        ' Awaiting a completed task keeps the method Async even though it does no asynchronous
        ' work.
        Await Task.CompletedTask
        Using methodLogger As New MethodLogger(Me)
            Try
                ' The parameters are stored before the database check, so they stay assigned even
                ' if preparation then fails.
                _Params = EnsureParamsValid(Of UpdateLogWithListenerRequestsTaskParams)(params)

                If MyriadDatabase Is Nothing Then
                    Return New Common6.BooleanResult(False) With {.FailMessage = My.Resources.DatabaseResources.NoMyriaddatabaseObjectText}
                End If

                ' Fixes the log hour date before the task is marked Prepared, because
                ' DoTaskWorkAsync builds its range from LogHourStartUtc.
                _Params.ResolveLogHourDate()
                SetStatus(MyriadTasks.MyriadTaskBase.TaskStatusEnum.Prepared)

                Return Common6.BooleanResult.TrueResult()
            Catch ex As Exception
                ' A failure during preparation marks the task Faulted and returns the exception as
                ' a failed result.
                SetStatus(MyriadTasks.MyriadTaskBase.TaskStatusEnum.Faulted)
                Return New Common6.BooleanResult(ex)
            End Try
        End Using
    End Function

End Class
