' Exposes favourites and QAE requests (state, mode change, play, cue, dump) as async methods that
' each call a named server hub method through _HubProxy and unwrap the reply. Every method first
' checks _HubProxy and returns early when it is Nothing. Each method catches exceptions from the
' call, reports them through ___BRDebug.ReportError and returns a fallback value instead of
' throwing. QaeGetState also updates the cached QaeState, and QaeDumpItemAsync also bumps
' _QaeDumpCount.
Imports System.Windows
Imports System.Windows.Threading
Imports Microsoft.AspNet.SignalR.Client
Imports GaldeLio.Common6
Imports GaldeLio.Common6.IO
Imports GaldeLio.Common6.Extensions
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.DbCoreShared
Imports GaldeLio.MyriadMediaEngineCore6.MediaEngine.ExceptionReport
Imports GaldeLio.MyriadPublicData.Core
Namespace Connections.SignalR


    Partial Public Class PlayoutManagerClient
        Inherits RemoteClientConnectionBase
        Implements IPlayoutManagerCallback

        ''' <summary>
        ''' Unlike the other methods, this returns the whole BooleanResult, so callers must handle
        ''' three outcomes: Nothing when there is no proxy, a failed result wrapping the exception
        ''' when the call throws, or the server's own reply.
        ''' </summary>
        Public Async Function FavouritesSetItemAsync(setType As FavouritesTypeEnum, title As String, favouriteIndex As Integer, mediaId As Integer) As Task(Of BooleanResult)
            Dim result As BooleanResult = Nothing
            If Me._HubProxy Is Nothing Then Return Nothing
            Try
                result = Await Me._HubProxy.Invoke(Of BooleanResult)("FavouritesSetItem", setType, title, favouriteIndex, mediaId)
            Catch ex As Exception
                ___BRDebug.ReportError(String.Format("Setting Favourite '{0}' {1} ({2})", title, favouriteIndex, mediaId), ex, True, False)
                result = New BooleanResult(False, ex)
            End Try
            Return result
        End Function


        ''' <summary>
        ''' Only a non-null state overwrites the cached QaeState, so a null reply or a failed call
        ''' leaves the previous cached value in place. The caller gets Nothing in each of those
        ''' cases and when there is no proxy.
        ''' </summary>
        Public Async Function QaeGetState() As Task(Of QaeState)
            Dim result As ObjectResult(Of QaeState)
            If Me._HubProxy Is Nothing Then Return Nothing
            Try
                result = Await Me._HubProxy.Invoke(Of ObjectResult(Of QaeState))("QaeGetState")
                If result?.Result IsNot Nothing Then
                    Me.QaeState = result.Result
                End If
                Return result?.Result
            Catch ex As Exception
                ___BRDebug.ReportError("Requesting the QAE State", ex, True, False)
            End Try
            Return Nothing
        End Function
        ''' <summary>
        ''' This overload sends only the mode to "QaeChangeMode". False is returned alike for no
        ''' proxy, a null reply, a server refusal or an exception, so callers cannot tell them
        ''' apart.
        ''' </summary>
        Public Async Function ChangeQaeModeAsync(newMode As QaeModeEnum) As Task(Of Boolean)
            Dim result As BooleanResult = Nothing
            If Me._HubProxy Is Nothing Then Return False
            Try
                result = Await Me._HubProxy.Invoke(Of BooleanResult)("QaeChangeMode", newMode)
                If result IsNot Nothing Then Return result.Result
            Catch ex As Exception
                ___BRDebug.ReportError("changing the QAE Mode", ex, True, False)
            End Try
            Return False
        End Function
        ''' <summary>
        ''' This overload sends the whole params object to the separate hub method
        ''' "QaeChangeModeParams". Its fallback rules match the mode-only overload.
        ''' </summary>
        Public Async Function ChangeQaeModeAsync(params As IQae.ChangeModeParams) As Task(Of Boolean)
            Dim result As BooleanResult = Nothing
            If Me._HubProxy Is Nothing Then Return False
            Try
                result = Await Me._HubProxy.Invoke(Of BooleanResult)("QaeChangeModeParams", params)
                If result IsNot Nothing Then Return result.Result
            Catch ex As Exception
                ___BRDebug.ReportError("changing the QAE Mode", ex, True, False)
            End Try
            Return False
        End Function

        ''' <summary>
        ''' The reason value is passed to the server unchanged. True means only that the server's
        ''' BooleanResult reported success.
        ''' </summary>
        Public Async Function QaeRequestPlayItemAsync(itemIndex As Integer, reason As QnxtAudioEngine.QaeGoReasonEnum) As Task(Of Boolean)
            Dim result As BooleanResult = Nothing
            If Me._HubProxy Is Nothing Then Return False
            Try
                result = Await Me._HubProxy.Invoke(Of BooleanResult)("QaeRequestPlayItem", itemIndex, reason)
                If result Is Nothing Then Return False
                Return result.Result
            Catch ex As Exception
                ___BRDebug.ReportError($"Requesting play QAE Item {itemIndex}", ex, True, False)
            End Try
            Return False
        End Function

        Public Async Function QaeRequestCueItemAsync(itemIndex As Integer) As Task(Of Boolean)
            Dim result As BooleanResult = Nothing
            If Me._HubProxy Is Nothing Then Return False
            Try
                result = Await Me._HubProxy.Invoke(Of BooleanResult)("QaeRequestCueItem", itemIndex)
                If result Is Nothing Then Return False
                Return result.Result
            Catch ex As Exception
                ___BRDebug.ReportError($"Requesting Cue of QAE Item {itemIndex}", ex, True, False)
            End Try
            Return False
        End Function


        Public Async Function QaeDumpItemAsync(itemIndex As Integer, dumpType As QaeBase.DumpTypeEnum) As Task(Of Boolean)
            Dim result As BooleanResult = Nothing
            If Me._HubProxy Is Nothing Then Return False
            ' The count is raised before the call and is never lowered here. It therefore counts
            ' every attempted dump once a proxy exists, including ones that fail or are refused.
            ' Interlocked keeps the increment atomic when dumps are requested concurrently.
            System.Threading.Interlocked.Increment(Me._QaeDumpCount)
            Try
                result = Await Me._HubProxy.Invoke(Of BooleanResult)("QaeDumpItem", itemIndex, dumpType)
                If result IsNot Nothing Then Return result.Result
            Catch ex As Exception
                ___BRDebug.ReportError($"Dumping QAE Item {itemIndex}", ex, True, False)
            End Try
            Return False
        End Function

    End Class

End Namespace
