Imports System.ComponentModel
Imports GaldeLio.Common6
Imports GaldeLio.Directory6

Namespace MyriadTasks
    Public Class DeleteMediaItemMyriadTask
        Inherits MyriadTaskBase

        ''' <summary>
        ''' Cancellation is switched off for this task, so a delete run that has started is not
        ''' offered a cancel.
        ''' </summary>
        Public Sub New(ByVal creator As MyriadUser, ByVal database As MyriadDatabase, ByVal directory As DirectoryDatabase)
            MyBase.New(creator, database, directory)
            Me.Title = My.Resources.TaskResources.DeleteMediaItemTaskNameText
            Me.CanBeCancelled = False
        End Sub

        Public Enum SourceFieldTypeEnum
            ''' <summary>
            ''' The Description texts are human-readable labels for each choice; the numeric values
            ''' 0 and 1 are what the params hold.
            ''' </summary>
            <Description("Each line in the file is a Media Id")> MediaId = 0
            <Description("Each line in the file is an External Reference")> ExternalReference = 1
        End Enum

        Public Enum DeleteTypeEnum
            <Description("Delete a single Media Item")> [Single] = 0
            <Description("Delete all Media Items specified in a list file")> Multiple = 1
            ' Names the task view uses; the list file's ids must lie in the range.
            SingleMedia = [Single]
            ''' <summary>
            ''' SingleMedia and Range have the same underlying values as Single and Multiple, so
            ''' DoTaskWorkAsync's Select Case also matches them.
            ''' </summary>
            Range = Multiple
        End Enum

        ''' <summary>
        ''' Typed copy of the parameters that both delete paths read. It is filled either through
        ''' the Params setter or by DoPrepareWorkAsync, and must be set before DoTaskWorkAsync runs,
        ''' because the Select Case reads DeleteType from it.
        ''' </summary>
        Private _params As DeleteMediaItemMyriadTaskParams
        Public Overrides Property Params As MyriadTaskParamsBase
            Get
                Return Me._params
            End Get
            Set(ByVal value As MyriadTaskParamsBase)
                ' PropertyChanged is raised only when the value actually differs. DirectCast
                ' throws if a params object of another type is assigned.
                If Me._params Is Nothing OrElse Not Me._params.Equals(value) Then
                    Me._params = DirectCast(value, DeleteMediaItemMyriadTaskParams)
                    Me.NotifyPropertyChanged("Params")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Defaults are a single delete of media id 1 with the range 1 to 1. With those defaults, a
        ''' list-file run only deletes id 1 unless the range bounds are changed.
        ''' </summary>
        Public Class DeleteMediaItemMyriadTaskParams
            Inherits MyriadTaskParamsBase
            Private _DeleteType As DeleteTypeEnum = DeleteTypeEnum.Single
            Public Property DeleteType As DeleteTypeEnum
                Get
                    Return Me._DeleteType
                End Get
                Set(ByVal value As DeleteTypeEnum)
                    If Not Me._DeleteType.Equals(value) Then
                        Me._DeleteType = value
                        Me.NotifyPropertyChanged("DeleteType")
                    End If
                End Set
            End Property

            Private _SourceFieldType As SourceFieldTypeEnum = SourceFieldTypeEnum.MediaId
            Public Property SourceFieldType As SourceFieldTypeEnum
                Get
                    Return Me._SourceFieldType
                End Get
                Set(ByVal value As SourceFieldTypeEnum)
                    If Not Me._SourceFieldType.Equals(value) Then
                        Me._SourceFieldType = value
                        Me.NotifyPropertyChanged("SourceFieldType")
                    End If
                End Set
            End Property

            Private _ListFile As String
            Public Property ListFile As String
                Get
                    Return Me._ListFile
                End Get
                Set(ByVal value As String)
                    ' While the stored path is Nothing, any assignment, even another Nothing,
                    ' stores the value and raises the change notification.
                    If Me._ListFile Is Nothing OrElse Not Me._ListFile.Equals(value) Then
                        Me._ListFile = value
                        Me.NotifyPropertyChanged("ListFile")
                    End If
                End Set
            End Property

            Private _mediaId As Integer = 1
            Public Property MediaId As Integer
                Get
                    Return Me._mediaId
                End Get
                Set(ByVal value As Integer)
                    If Not Me._mediaId.Equals(value) Then
                        Me._mediaId = value
                        Me.NotifyPropertyChanged("MediaId")
                    End If
                End Set
            End Property

            ''' <summary>
            ''' RangeStartMediaId and RangeEndMediaId only gate the list-file path;
            ''' DeleteSingleMediaIdAsync ignores them.
            ''' </summary>
            Private _RangeStartMediaId As Integer = 1
            Public Property RangeStartMediaId As Integer
                Get
                    Return Me._RangeStartMediaId
                End Get
                Set(ByVal value As Integer)
                    If Not Me._RangeStartMediaId.Equals(value) Then
                        Me._RangeStartMediaId = value
                        Me.NotifyPropertyChanged("RangeStartMediaId")
                    End If
                End Set
            End Property

            Private _RangeEndMediaId As Integer = 1
            Public Property RangeEndMediaId As Integer
                Get
                    Return Me._RangeEndMediaId
                End Get
                Set(ByVal value As Integer)
                    If Not Me._RangeEndMediaId.Equals(value) Then
                        Me._RangeEndMediaId = value
                        Me.NotifyPropertyChanged("RangeEndMediaId")
                    End If
                End Set
            End Property
        End Class

        ''' <summary>
        ''' Checks whether the id is in use with a one-id range query, then deletes it. It records
        ''' the outcome both as TaskResult and as the task status.
        ''' </summary>
        Private Async Function DeleteSingleMediaIdAsync() As Task(Of BooleanResult)
            Try
                Dim inUse As List(Of Integer) = Me.MyriadDatabase.Media.ReadIdsInUse(Me._params.MediaId, Me._params.MediaId, False, True)
                ' An id that the query does not report, or a Nothing list, counts as success, and
                ' nothing is deleted.
                If inUse Is Nothing OrElse Not inUse.Contains(Me._params.MediaId) Then
                    Me.TaskResult = BooleanResult.TrueResult
                    Dim ret = BooleanResult.TrueResult
                    Me.SetStatus(TaskStatusEnum.Finished)
                    Return ret
                End If

                ' Only this path passes the task's Progress to the delete call; the list-file path
                ' passes Nothing.
                Dim success As Boolean = Await Me.MyriadDatabase.Media.DeleteItemAsync(Me._params.MediaId, Me.Progress, True)
                If Not success Then
                    Me.TaskResult = BooleanResult.FalseResult
                    Dim ret = BooleanResult.FalseResult
                    Me.SetStatus(TaskStatusEnum.Faulted)
                    Return ret
                End If

                Me.TaskResult = BooleanResult.TrueResult
                Dim ret2 = BooleanResult.TrueResult
                Me.SetStatus(TaskStatusEnum.Finished)
                Return ret2
            Catch ex As Exception
                ' Any exception becomes a failed result and a Faulted status carrying the
                ' exception, rather than propagating to the caller.
                Dim ret = New BooleanResult(ex)
                Me.TaskResult = New BooleanResult(False, ex)
                Me.SetStatusWithException(TaskStatusEnum.Faulted, ex)
                Return ret
            End Try
        End Function

        ''' <summary>
        ''' Lock retry budget. A failed attempt is always followed by a 5000 ms wait, including the
        ''' fifth, so giving up takes about 5 × 5 s = 25 s.
        ''' </summary>
        Private Const MAX_PASSES As Integer = 5
        Private Const DELAY_MS As Integer = 5000

        Private Async Function DeleteMediaFromListFile() As Task(Of BooleanResult)
            ' A missing list file returns success immediately, before any lock attempt or status
            ' change.
            If Not ___BRGeneral.CheckFileExists(Me._params.ListFile) Then
                Return BooleanResult.TrueResult
            End If

            Try
                Dim lines As List(Of String) = Nothing

                Dim lockedFileInfo As New System.IO.FileInfo(Me._params.ListFile)
                Dim lockedFile As System.IO.FileStream = Nothing
                Dim pass As Integer = 1

                Do While pass <= MAX_PASSES
                    Try
                        ' FileShare.None opens the file exclusively, so the open fails while
                        ' another process still has it open. The loop retries on that failure.
                        lockedFile = lockedFileInfo.Open(IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.None)
                        Exit Do
                    Catch ex As Exception
                        ' Each failed attempt is only written to the debug log; the directory
                        ' warning is logged once, after all passes fail.
                        ___BRDebug.Append2(5, String.Format(My.Resources.DatabaseResources.DeleteMediaMyriadTaskCouldNotLockFile0Colon1Text, Me._params.ListFile, ex.Message))
                    End Try

                    Await Task.Delay(DELAY_MS)
                    pass += 1
                Loop

                ' lockedFile stays Nothing only when every pass threw, so this is the
                ' retries-exhausted case.
                If lockedFile Is Nothing Then
                    Dim msg As String = String.Format(My.Resources.GeneralResources.CouldNotLockFile0AfterTries1Text, Me._params.ListFile, MAX_PASSES)
                    Me.LogToDirectory(msg, 0, DirectoryEventStatusEnum.Warning)
                    Return New BooleanResult(False, msg)
                End If

                ' Disposing the reader also closes the locked stream, so the exclusive lock ends
                ' before the ids are processed.
                Using streamrdr As New IO.StreamReader(lockedFile)
                    ' Lines are split on Environment.NewLine only, so a file written with a
                    ' different line ending can arrive as one long line.
                    lines = Split(streamrdr.ReadToEnd, Environment.NewLine).ToList
                End Using

                ' Case-insensitive de-duplication mainly matters for external references, where
                ' "ab1" and "AB1" collapse to one lookup.
                lines = lines.Distinct(StringComparer.InvariantCultureIgnoreCase).ToList

                If Not lines.Any Then
                    Return BooleanResult.TrueResult
                End If

                Dim mediaIds As New List(Of Integer)

                If Me._params.SourceFieldType = SourceFieldTypeEnum.MediaId Then
                    ' Lines that do not parse as integers, such as blanks or text, are silently
                    ' skipped.
                    Dim directIds As New List(Of Integer)
                    Dim tempId As Integer
                    For Each line As String In lines
                        If Integer.TryParse(line, tempId) Then
                            directIds.Add(tempId)
                        End If
                    Next
                    If Not directIds.Any Then
                        Return BooleanResult.TrueResult
                    End If
                    ' Second de-duplication after parsing: "5" and "05" are distinct strings but
                    ' both parse to 5.
                    directIds = directIds.Distinct.ToList

                    ' The ids are grouped into lists. Each list's First and Last become the bounds
                    ' of one in-use query, which reduces round trips compared with querying every
                    ' id separately.
                    Dim contiguousRanges As List(Of List(Of Integer)) = ModGeneral.ToContiguousRanges(directIds)
                    If contiguousRanges Is Nothing Then Return BooleanResult.TrueResult

                    For Each contiguousList In contiguousRanges
                        Dim subList As List(Of Integer) = Me.MyriadDatabase.Media.ReadIdsInUse(contiguousList.First,
                                                                                  contiguousList.Last,
                                                                                  False,
                                                                                  True)
                        ' Only ids the in-use query returns are collected, so listed ids that do
                        ' not exist are dropped without a warning.
                        If subList IsNot Nothing AndAlso subList.Any Then
                            mediaIds.AddRange(subList)
                        End If
                    Next
                ElseIf Me._params.SourceFieldType = SourceFieldTypeEnum.ExternalReference Then
                    ' One asynchronous lookup per non-blank line. A reference can yield several
                    ' media ids, all of which are queued for deletion.
                    For Each line As String In lines
                        If String.IsNullOrWhiteSpace(line) Then
                            Continue For
                        End If
                        Dim subList As List(Of Integer) = Await Me.MyriadDatabase.Media.ReadMediaIdsByExternalReferenceAsync(line, Nothing, True)
                        If subList IsNot Nothing AndAlso subList.Any Then
                            mediaIds.AddRange(subList)
                        End If
                    Next
                End If

                If mediaIds IsNot Nothing AndAlso mediaIds.Count > 0 Then
                    For Each mediaId As Integer In mediaIds
                        ' Out-of-range ids are logged and skipped, not deleted. For example, with
                        ' the range 1 to 1, id 7 produces a warning and the loop moves on.
                        If Not mediaId.IsInRange(Me._params.RangeStartMediaId, Me._params.RangeEndMediaId) Then
                            Dim msg As String = String.Format(My.Resources.DatabaseResources.CouldNotDeleteMediaId0NotInSpecifiedRange12Text,
                                                              mediaId.ToInvariantString,
                                                              Me._params.RangeStartMediaId,
                                                              Me._params.RangeEndMediaId)
                            Me.LogToDirectory(msg, 0, DirectoryEventStatusEnum.Warning)
                            Continue For
                        End If
                        Dim success As Boolean = Await Me.MyriadDatabase.Media.DeleteItemAsync(mediaId, Nothing, True)
                        ' A failed delete is logged and the loop continues, so one bad id does not
                        ' stop the rest of the list.
                        If Not success Then
                            Dim msg1 As String = String.Format(My.Resources.DatabaseResources.FailedToDeleteMediaIdText,
                                                               mediaId.ToInvariantString)
                            Me.LogToDirectory(msg1, 0, DirectoryEventStatusEnum.Warning)
                        End If
                    Next
                End If

                ' The list-file run reports success even when some ids were skipped or failed;
                ' those cases appear only as directory warnings.
                Dim ret As BooleanResult = BooleanResult.TrueResult

                Try
                    ' The list file is removed after processing. If that removal throws, the error
                    ' is logged as a warning and the true result is kept.
                    GeneralEx.DFSDelete(Me._params.ListFile)
                Catch ex As Exception
                    Me.LogToDirectory(String.Format(My.Resources.GeneralResources.CouldNotDeleteListFile0ColonText, Me._params.ListFile, ex.Message), 0, DirectoryEventStatusEnum.Warning)
                End Try

                Me.TaskResult = ret
                Me.SetStatus(TaskStatusEnum.Finished)
                Return ret
            Catch ex As Exception
                Dim ret As New BooleanResult(ex)
                Me.TaskResult = New BooleanResult(False, ex)
                Me.SetStatusWithException(TaskStatusEnum.Faulted, ex)
                Return ret
            End Try
        End Function

        ''' <summary>
        ''' The method finishes synchronously; the awaited completed task only satisfies the Async
        ''' signature.
        ''' </summary>
        Protected Overrides Async Function DoPrepareWorkAsync(ByVal params As MyriadTaskParamsBase) As Task(Of BooleanResult)
            Await Task.CompletedTask

            Try
                ' If validation throws, the exception is returned as a failed result, and the
                ' status is not moved to Prepared.
                Me._params = Me.EnsureParamsValid(Of DeleteMediaItemMyriadTaskParams)(params)
                Me.SetStatus(TaskStatusEnum.Prepared)
                Return BooleanResult.TrueResult
            Catch ex As Exception
                Dim ret As New BooleanResult(ex)
                Return ret
            End Try
        End Function

        ''' <summary>
        ''' Chooses the delete path from DeleteType. Any value outside the enum's two underlying
        ''' values falls through to the invalid-type result below.
        ''' </summary>
        Protected Overrides Async Function DoTaskWorkAsync() As Task(Of BooleanResult)
            Select Case Me._params.DeleteType
                Case DeleteTypeEnum.Single : Return Await Me.DeleteSingleMediaIdAsync
                Case DeleteTypeEnum.Multiple : Return Await Me.DeleteMediaFromListFile
            End Select
            Return New BooleanResult(False, My.Resources.GeneralResources.InvalidDeletetypeSpecifiedText)
        End Function
    End Class
End Namespace
