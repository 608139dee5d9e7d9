' Defines an abstract split player driven over a remote connection. Subclasses supply sending a
' social message and fetching the number of splits, while this base holds the connection id and
' the remote status. Listeners learn of status changes through both the RemoteStatusUpdated event
' and property-change notification.
Imports GaldeLio.Common6
Imports GaldeLio.Common6.PropertyHelpers
Imports GaldeLio.MyriadCore6.Connections
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadPlayoutCore6.Connections

Namespace Splits

Public MustInherit Class RemoteSplitPlayerBase
	Inherits SplitPlayerBase
	Public MustOverride Function SendSocialMessageAsync(reference As String, message As String, source As SendSocialMessageSourceEnum) As Task
  
  Public Sub New(database As MyriadDatabase, stationId As Integer, attributesStationId As Integer, settings As StationSettings.SplitSettingsClass)
    MyBase.New(database, stationId, attributesStationId, settings, True, True)

  End Sub
	Public MustOverride Function GetNumberSplits() As Task(Of Common6.BooleanResult)
  Private _RemoteConnectionId As String
  Public Property RemoteConnectionId() As String
    Get
      Return _RemoteConnectionId
    End Get
    Set(value As String)
      _RemoteConnectionId = value
    End Set
  End Property
  Public Event RemoteStatusUpdated(sender As RemoteSplitPlayerBase, newStatus As SplitStatus)
  Private _RemoteStatus As SplitStatus

  Public Property RemoteStatus As SplitStatus
    Get
      Return _RemoteStatus
    End Get
    Set(ByVal value As SplitStatus)
      ' Both notifications fire only when the value differs by Equals. While the stored status is
      ' Nothing, every assignment counts as a change, including assigning Nothing again.
      If _RemoteStatus Is Nothing OrElse Not _RemoteStatus.Equals(value) Then
        _RemoteStatus = value
        RaiseEvent RemoteStatusUpdated(Me, value)
        NotifyPropertyChanged("RemoteStatus")

      End If
    End Set
  End Property
End Class

End Namespace
