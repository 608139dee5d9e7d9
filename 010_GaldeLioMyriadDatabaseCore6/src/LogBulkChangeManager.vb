''' <summary>
''' Brackets a bulk change on an ILog. The constructor calls BeginBulkChange with the reason, and
''' Dispose calls FinishBulkChange with the same reason, so a Using block keeps the two calls
''' paired. The log is held by a weak reference, and if it has been collected before Dispose, the
''' finish call is skipped.
''' </summary>
Public Class LogBulkChangeManager
    Implements IDisposable

    Public Enum BulkChangeManagerReasonEnum
        Unknown
        AddingItems
        DeletingItems
        SoftDeletingItems
        SwappingItems
        SegueEditor
        Remote
        ' The segue editor saving its segue.
        SaveSegue = SegueEditor
        ''' <summary>
        ''' Numbered explicitly from 7, straight after Remote's implicit 6.
        ''' </summary>
        EasyMultipleItemEdit = 7
        EasyMultipleItemEditSkipUndo = 8
        EditLog = 9
    End Enum

    ''' <summary>
    ''' Weak, so this manager does not keep the log alive.
    ''' </summary>
    Private _ParentLog As WeakReference(Of ILog)
    Public Property Reason As BulkChangeManagerReasonEnum

    Private Sub New()

    End Sub

    Public Sub New(parentLog As ILog, reason As BulkChangeManagerReasonEnum)
        Me._ParentLog = New WeakReference(Of ILog)(parentLog)
        Me.Reason = reason

        parentLog.BeginBulkChange(reason)
    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Runs only once: the flag set below, together with clearing the reference, makes later
        ' Dispose calls do nothing.
        If Not Me.disposedValue Then
            If disposing Then
                If Me._ParentLog IsNot Nothing Then
                    Dim lg As ILog = Nothing
                    If Me._ParentLog.TryGetTarget(lg) AndAlso lg IsNot Nothing Then
                        lg.FinishBulkChange(Me.Reason)
                    End If

                    Me._ParentLog = Nothing
                End If
            End If
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
    End Sub
#End Region


End Class
