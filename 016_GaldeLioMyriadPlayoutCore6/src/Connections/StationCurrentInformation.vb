Imports System.ComponentModel
Imports GaldeLio.MyriadCore6.NowPlaying
Imports GaldeLio.MyriadDatabaseCore6

Namespace Connections
  Public Class StationCurrentInformation
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Friend Sub NotifyPropertyChanged(propName As String)
      RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Private ReadOnly _ShowInformation As New ShowInformation

    ''' <summary>
    ''' Changes initiated through <see cref="IStation.HourModeControl"/> end up here.
    ''' </summary>
    Public CurrentHourMode As DbCoreShared.QaeModeEnum

    Public ReadOnly Property ShowInformation As ShowInformation
      Get
        Return _ShowInformation
      End Get
    End Property

    ''' <summary>
    ''' For the current On Air Configuration only (don't assume things happen "On Switch" or "Near End" or "Far End"). If
    ''' just one OCP, there's just one item here. If the On Airs are transitioning, we'll have two or three items.
    ''' </summary>
    ''' <remarks>
    ''' The NPSS' OnLogItemStarted() updates the first item.
    ''' </remarks>
    Public ReadOnly CurrentOcpLogItems As New LogItems

    ''' <summary>
    ''' Guards CurrentOcpLogItems. Code that changes that list should hold it so
    ''' GetCurrentOcpLogItems never copies a half-updated list.
    ''' </summary>
    Public ReadOnly CurrentOcpLogItemsLock As New Object

    Public OverrideOwner As Object

    Private _NowPlayingOverrideItem As LogItem

    Public Property NowPlayingOverrideItem As LogItem
      Get
        Return _NowPlayingOverrideItem
      End Get
      Set(value As LogItem)
        ' While no override is set, every assignment stores the value and notifies, even when
        ' assigning Nothing.
        If _NowPlayingOverrideItem Is Nothing OrElse Not _NowPlayingOverrideItem.Equals(value) Then
          _NowPlayingOverrideItem = value
          Me.NotifyPropertyChanged("NowPlayingOverrideItem")
        End If
      End Set
    End Property

    ''' <summary>
    ''' Returns a copy taken under CurrentOcpLogItemsLock, so callers can enumerate it without the
    ''' lock. An override replaces the first item, or becomes the only item when the list is empty.
    ''' </summary>
    Public Function GetCurrentOcpLogItems(includeOverrides As Boolean) As List(Of LogItem)
      Dim result As List(Of LogItem)
      SyncLock CurrentOcpLogItemsLock
        result = CurrentOcpLogItems.ToList
        If includeOverrides AndAlso NowPlayingOverrideItem IsNot Nothing Then
          If result.Count = 0 Then result.Add(NowPlayingOverrideItem) Else result(0) = NowPlayingOverrideItem
        End If
      End SyncLock

      Return result
    End Function

    Public Event CurrentOCPItemsChanged(sender As StationCurrentInformation, e As EventArgs)

    ''' <summary>
    ''' Handlers run synchronously on the caller's thread.
    ''' </summary>
    Friend Sub TriggerCurrentOCPItemsChanged()
      RaiseEvent CurrentOCPItemsChanged(Me, EventArgs.Empty)
    End Sub

    Public Event ShowInfoChanged(sender As StationCurrentInformation, e As EventArgs)

    Friend Sub TriggerShowInfoChanged()
      RaiseEvent ShowInfoChanged(Me, EventArgs.Empty)
    End Sub

  End Class
End Namespace
