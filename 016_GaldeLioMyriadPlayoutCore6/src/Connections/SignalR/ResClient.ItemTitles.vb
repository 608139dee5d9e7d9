' Client-side wrappers that send item-title operations (read, in-use check, rename, delete,
' removal of unused titles, merge) to a SignalR hub by method name and return the hub's typed
' result object. Each call first checks the shared hub proxy field. When that field is Nothing, no
' request is sent and a failed result carrying the not-connected text is returned. Any exception
' from Invoke is passed to ___BRDebug.ReportError, and the message it returns is wrapped with the
' exception in a failed result, so callers check the result instead of catching.
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.MyriadMedia
Imports GaldeLio.MyriadMediaEngineCore6
Imports Microsoft.AspNet.SignalR.Client

Namespace Connections.SignalR
Partial Public Class ResClient
    Inherits RemoteClientConnectionBase

#Region "Methods"

#Region "Async Methods"
    ''' <summary>
    ''' Passes the in-use filter straight to the hub, so which titles come back is decided on the
    ''' server side.
    ''' </summary>
    Public Async Function ReadAllItemTitlesAsync(ByVal isInUse As MediaFieldInUseEnum) As Task(Of ObjectResult(Of List(Of ItemTitleInfo)))
        If Me._HubProxy Is Nothing Then
            Return New ObjectResult(Of List(Of ItemTitleInfo)) With {
                .FailMessage = My.Resources.GeneralResources.NotConnectedText
            }
        End If

        Try
            ' The string must match the hub method name exactly, because SignalR resolves the call
            ' by name at run time and a mismatch only fails when invoked.
            Return Await Me._HubProxy.Invoke(Of ObjectResult(Of List(Of ItemTitleInfo)))("ReadAllItemTitles", isInUse)
        Catch ex As Exception
            Dim errorMessage = ___BRDebug.ReportError("reading all ItemTitles", ex, True, False)
            Return New ObjectResult(Of List(Of ItemTitleInfo))(errorMessage, ex)
        End Try
    End Function

    ''' <summary>
    ''' The hub decides whether the title is in use; the BooleanResult carries that answer or a
    ''' failure message.
    ''' </summary>
    Public Async Function ReadIsItemTitleInUse(ByVal itemTitleId As Integer) As Task(Of BooleanResult)
        If Me._HubProxy Is Nothing Then
            Return New BooleanResult With {
                .FailMessage = My.Resources.GeneralResources.NotConnectedText
            }
        End If

        Try
            Return Await Me._HubProxy.Invoke(Of BooleanResult)("ReadIsItemTitleInUse", itemTitleId)
        Catch ex As Exception
            Dim errorMessage = ___BRDebug.ReportError("checking if the ItemTitle name is in use", ex, True, False)
            Return New BooleanResult(errorMessage, ex)
        End Try
    End Function

    ''' <summary>
    ''' The whole info object is serialized as the single hub argument, so the server sees whatever
    ''' fields it holds.
    ''' </summary>
    Public Async Function RenameItemTitleAsync(ByVal info As ItemTitleInfo) As Task(Of BooleanResult)
        If Me._HubProxy Is Nothing Then
            Return New BooleanResult With {
                .FailMessage = My.Resources.GeneralResources.NotConnectedText
            }
        End If

        Try
            Return Await Me._HubProxy.Invoke(Of BooleanResult)("RenameItemTitle", info)
        Catch ex As Exception
            Dim errorMessage = ___BRDebug.ReportError("renaming the ItemTitle", ex, True, False)
            Return New BooleanResult(errorMessage, ex)
        End Try
    End Function

    ''' <summary>
    ''' Does no work and completes at once.
    ''' </summary>
    Protected Overrides Async Function DoDisconnectedWorkAsync() As Task
        Await Task.CompletedTask
    End Function

    Public Async Function DeleteItemTitleAsync(ByVal itemTitleId As Integer) As Task(Of BooleanResult)
        If Me._HubProxy Is Nothing Then
            Return New BooleanResult With {
                .FailMessage = My.Resources.GeneralResources.NotConnectedText
            }
        End If

        Try
            Return Await Me._HubProxy.Invoke(Of BooleanResult)("DeleteItemTitle", itemTitleId)
        Catch ex As Exception
            Dim errorMessage = ___BRDebug.ReportError("deleting the ItemTitle", ex, True, False)
            Return New BooleanResult(errorMessage, ex)
        End Try
    End Function

    ''' <summary>
    ''' The hub returns an IntegerResult, whose value is presumably the number of titles removed.
    ''' </summary>
    Public Async Function DeleteAllUnusedItemTitlesAsync() As Task(Of IntegerResult)
        If Me._HubProxy Is Nothing Then
            Return New IntegerResult With {
                .FailMessage = My.Resources.GeneralResources.NotConnectedText
            }
        End If

        Try
            Return Await Me._HubProxy.Invoke(Of IntegerResult)("DeleteAllUnusedItemTitles")
        Catch ex As Exception
            Dim errorMessage = ___BRDebug.ReportError("deleting unused ItemTitles", ex, True, False)
            ' On failure the value is 0, so a 0 alone does not mean success; check the fail
            ' message.
            Return New IntegerResult(0, ex) With {
                .FailMessage = errorMessage
            }
        End Try
    End Function

    ''' <summary>
    ''' Despite its name, itemTitleIds holds full ItemTitleInfo objects, which are sent with the
    ''' destination as two hub arguments in that order.
    ''' </summary>
    Public Async Function MergeItemTitlesAsync(itemTitleIds As List(Of ItemTitleInfo), destinationItemTitleInfo As ItemTitleInfo) As Task(Of IntegerResult)
        If Me._HubProxy Is Nothing Then
            Return New IntegerResult With {
                .FailMessage = My.Resources.GeneralResources.NotConnectedText
            }
        End If

        Try
            Return Await Me._HubProxy.Invoke(Of IntegerResult)("MergeItemTitles", itemTitleIds, destinationItemTitleInfo)
        Catch ex As Exception
            Dim errorMessage = ___BRDebug.ReportError("merging the ItemTitles", ex, True, False)
            ' As with the unused-title delete, a failed merge reports 0 alongside the error
            ' message and exception.
            Return New IntegerResult(0, ex) With {
                .FailMessage = errorMessage
            }
        End Try
    End Function
#End Region

#End Region

End Class
End Namespace
