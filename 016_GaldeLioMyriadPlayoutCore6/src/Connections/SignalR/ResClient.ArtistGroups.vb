' Forwards artist-group operations, and one item-title lookup, from this client to a SignalR hub
' through _HubProxy, returning the hub's typed result objects unchanged. Every method follows the
' same pattern: if _HubProxy is Nothing it returns a failed result carrying the not-connected text
' without calling anything. Otherwise it awaits Invoke with a hub method name and positional
' arguments. Any exception is reported through ___BRDebug.ReportError and turned into a failed
' result, so callers check the result rather than catching exceptions.
Option Strict On


Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEngineCore6

Namespace Connections.SignalR
Partial Public Class ResClient
    Inherits RemoteClientConnectionBase

    ''' <summary>
    ''' Both Boolean arguments are sent positionally, so their order here must match the hub
    ''' method's parameter order; the generic type on Invoke decides how the reply is deserialized.
    ''' </summary>
    Public Async Function ReadAllArtistGroupsAsync(ByVal includeDeleted As Boolean, ByVal readMembers As Boolean) As Task(Of ObjectResult(Of List(Of ArtistGroupInfo)))
        ' This early return happens before any await, so the task completes at once with only
        ' FailMessage set.
        If _HubProxy Is Nothing Then Return New ObjectResult(Of List(Of ArtistGroupInfo)) With {.FailMessage = Global.GaldeLio.MyriadPlayoutCore6.My.Resources.GeneralResources.NotConnectedText}
        Try
            Return Await _HubProxy.Invoke(Of ObjectResult(Of List(Of ArtistGroupInfo)))("ReadAllArtistGroups", includeDeleted, readMembers)
        Catch ex As Exception
            ' The text returned by ReportError becomes the failure message, and the exception is
            ' kept on the result for the caller.
            Dim msg = ___BRDebug.ReportError("reading all Artist Groups", ex, True, False)
            Return New ObjectResult(Of List(Of ArtistGroupInfo))(msg, ex)
        End Try
    End Function
    ''' <summary>
    ''' The hub's IntegerResult is passed straight back; what its value holds is decided by the hub.
    ''' </summary>
    Public Async Function WriteArtistGroupAsync(ByVal info As ArtistGroupInfo, ByVal flags As MyriadMedia.WriteArtistGroupFlags) As Task(Of IntegerResult)
        If _HubProxy Is Nothing Then Return New IntegerResult With {.FailMessage = Global.GaldeLio.MyriadPlayoutCore6.My.Resources.GeneralResources.NotConnectedText}
        Try
            Return Await _HubProxy.Invoke(Of IntegerResult)("WriteArtistGroup", info, flags)
        Catch ex As Exception
            Dim msg = ___BRDebug.ReportError("Writing the Artist Group", ex, True, False)
            Return New IntegerResult(msg, ex)
        End Try
    End Function
    ''' <summary>
    ''' Only the group id crosses the wire; this and the restore method are otherwise the same.
    ''' </summary>
    Public Async Function DeleteArtistGroupAsync(ByVal artistGroupId As Integer) As Task(Of BooleanResult)
        If _HubProxy Is Nothing Then Return New BooleanResult With {.FailMessage = Global.GaldeLio.MyriadPlayoutCore6.My.Resources.GeneralResources.NotConnectedText}
        Try
            Return Await _HubProxy.Invoke(Of BooleanResult)("DeleteArtistGroup", artistGroupId)
        Catch ex As Exception
            Dim msg = ___BRDebug.ReportError("Deleting the Artist Group", ex, True, False)
            Return New BooleanResult(msg, ex)
        End Try
    End Function
    Public Async Function RestoreArtistGroupAsync(ByVal artistGroupId As Integer) As Task(Of BooleanResult)
        If _HubProxy Is Nothing Then Return New BooleanResult With {.FailMessage = Global.GaldeLio.MyriadPlayoutCore6.My.Resources.GeneralResources.NotConnectedText}
        Try
            Return Await _HubProxy.Invoke(Of BooleanResult)("RestoreArtistGroup", artistGroupId)
        Catch ex As Exception
            Dim msg = ___BRDebug.ReportError("Restoring the Artist Group", ex, True, False)
            Return New BooleanResult(msg, ex)
        End Try
    End Function
    ''' <summary>
    ''' Group id, artist id and flags are sent in that order; the remove method below uses the same
    ''' argument layout.
    ''' </summary>
    Public Async Function AddArtistToArtistGroupAsync(ByVal artistGroupId As Integer, ByVal artistId As Integer, ByVal flags As MyriadMedia.WriteArtistGroupFlags) As Task(Of BooleanResult)
        If _HubProxy Is Nothing Then Return New BooleanResult With {.FailMessage = Global.GaldeLio.MyriadPlayoutCore6.My.Resources.GeneralResources.NotConnectedText}
        Try
            Return Await _HubProxy.Invoke(Of BooleanResult)("AddArtistToArtistGroup", artistGroupId, artistId, flags)
        Catch ex As Exception
            Dim msg = ___BRDebug.ReportError("Adding the artist to the Artist Group", ex, True, False)
            Return New BooleanResult(msg, ex)
        End Try
    End Function
    Public Async Function RemoveArtistFromArtistGroupAsync(ByVal artistGroupId As Integer, ByVal artistId As Integer, ByVal flags As MyriadMedia.WriteArtistGroupFlags) As Task(Of BooleanResult)
        If _HubProxy Is Nothing Then Return New BooleanResult With {.FailMessage = Global.GaldeLio.MyriadPlayoutCore6.My.Resources.GeneralResources.NotConnectedText}
        Try
            Return Await _HubProxy.Invoke(Of BooleanResult)("RemoveArtistFromArtistGroup", artistGroupId, artistId, flags)
        Catch ex As Exception
            Dim msg = ___BRDebug.ReportError("Removing the artist from the Artist Group", ex, True, False)
            Return New BooleanResult(msg, ex)
        End Try
    End Function
    ''' <summary>
    ''' The name string is sent as is, with no trimming or empty check on this side.
    ''' </summary>
    Public Async Function ReadOrInsertItemTitleAsync(ByVal itemTitleName As String) As Task(Of IntegerResult)
        If _HubProxy Is Nothing Then Return New IntegerResult With {.FailMessage = Global.GaldeLio.MyriadPlayoutCore6.My.Resources.GeneralResources.NotConnectedText}
        Try
            Return Await _HubProxy.Invoke(Of IntegerResult)("ReadOrInsertItemTitle", itemTitleName)
        Catch ex As Exception
            Dim msg = ___BRDebug.ReportError("checking/creating the ItemTitle name", ex, True, False)
            ' Unlike the other methods, the result is built with an explicit 0 value and the
            ' exception, and the object initializer then sets FailMessage after the constructor
            ' has run, replacing any message the constructor set.
            Return New IntegerResult(0, ex) With {.FailMessage = msg}
        End Try
    End Function
End Class
End Namespace
