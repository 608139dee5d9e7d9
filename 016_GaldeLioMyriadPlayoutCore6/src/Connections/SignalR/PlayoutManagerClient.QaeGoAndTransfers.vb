Imports System.Threading
Imports Newtonsoft.Json
Imports GaldeLio.Common6

Namespace Connections.SignalR
Partial Public Class PlayoutManagerClient
  Inherits RemoteClientConnectionBase
  Implements IPlayoutManagerCallback

#Region "QAE"

  ''' <summary>
  ''' Toggle Item between Primary and Secondary
  ''' </summary>
  Public Async Function QaeToggleItemChainTypeAsync(itemIndex As Integer) As Task(Of Boolean)
    If _HubProxy Is Nothing Then Return False
    Interlocked.Increment(_QaeToggleChainTypeCount)

    Try
      Dim Result = Await _HubProxy.Invoke(Of BooleanResult)("QaeToggleItemChainType", itemIndex)
      Return Result?.Result

    Catch ex As Exception
      ReportError($"Toggling QAE Item Chain Type {itemIndex}", ex, True, False)
    End Try

    Return False
  End Function

  Public Async Function QaeGoAsync() As Task(Of Boolean)
    If _HubProxy Is Nothing Then Return False
    Interlocked.Increment(_QaeGoCount)

    Try
      Dim Result = Await _HubProxy.Invoke(Of BooleanResult)("QaeGo")
      Return Result?.Result

    Catch ex As Exception
      ReportError("Sending QAE GO", ex, True, False)
    End Try

    Return False
  End Function

  Private Async Sub DoChangeQaeEventsRequestAsync(newvalue As Boolean)
    Try
      If newvalue Then
        Dim Result = Await _HubProxy.Invoke(Of BooleanResult)("QaeStartEvents")

        If Result?.Result Then
          Dim oldTNH = _HubProxy.JsonSerializer.TypeNameHandling
          Try
            _HubProxy.JsonSerializer.TypeNameHandling = TypeNameHandling.Auto
            Dim jres = Await _HubProxy.Invoke(Of ObjectResult(Of QaeItems))("QaeGetCurrentItems")
            _HubProxy.JsonSerializer.TypeNameHandling = oldTNH
            SetQaeCurrentItems(jres?.Result)
          Catch ex As Exception
            SetQaeCurrentItems(Nothing)
          Finally
            _HubProxy.JsonSerializer.TypeNameHandling = oldTNH
          End Try
        End If
      Else
        Await _HubProxy.Invoke(Of BooleanResult)("QaeStopEvents")
      End If
    Catch ex As Exception
      ReportError($"Changing QAE Events to {newvalue}", ex, True, False)
    End Try
  End Sub

#End Region

#Region "Smooth Stream"

  ''' <summary>
  ''' Gets the Remote Profile Name 
  ''' </summary>
  Public Async Function GetRemoteProfileNameAsync() As Task(Of String)
    If _HubProxy Is Nothing Then Return Nothing

    Try
      Dim Result = Await _HubProxy.Invoke(Of StringResult)("GetProfileName")
      Return Result?.Result

    Catch ex As Exception
      ReportError("reading the remote Profile Name", ex, True, False)
    End Try

    Return Nothing
  End Function

#End Region

#Region "Smart Transfer API"

  Public Async Function QaeRequestStartSmartTransferAsync(destLocationId As Integer) As Task(Of BooleanResult)
    If _HubProxy Is Nothing Then Return New BooleanResult(False, Localisation.My.Resources.GeneralResources.NotConnectedText)

    Try
      Return Await _HubProxy.Invoke(Of BooleanResult)("QaeStartSmartTransfer", destLocationId)

    Catch ex As Exception
      ReportError("requesting Log Playback to be transferred", ex, True, False)
      Return New BooleanResult(False, ex)
    End Try
  End Function

  Public Async Function QaeCompleteSmartTransfer() As Task(Of BooleanResult)
    If _HubProxy Is Nothing Then Return New BooleanResult(False, Localisation.My.Resources.GeneralResources.NotConnectedText)

    Try
      Return Await _HubProxy.Invoke(Of BooleanResult)("QaeCompleteSmartTransfer")

    Catch ex As Exception
      ReportError("requesting completion of Log Playback transfer", ex, True, False)
      Return New BooleanResult(False, ex)
    End Try
  End Function

  Public Async Function QaeCancelSmartTransferAsync() As Task(Of BooleanResult)
    If _HubProxy Is Nothing Then Return New BooleanResult(False, Localisation.My.Resources.GeneralResources.NotConnectedText)

    Try
      Return Await _HubProxy.Invoke(Of BooleanResult)("QaeCancelSmartTransfer")

    Catch ex As Exception
      ReportError("requesting cancellation of Log Playback transfer", ex, True, False)
      Return New BooleanResult(False, ex)
    End Try
  End Function

#End Region

End Class
End Namespace
