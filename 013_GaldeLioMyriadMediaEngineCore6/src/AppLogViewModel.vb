Imports System.Collections.Concurrent
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows.Threading

''' <summary>
''' View mode for App Log.
''' </summary>
Public Class AppLogViewModel : Implements INotifyPropertyChanged, IDisposable

    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub
    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

    Public Sub New()

    End Sub

    Public Sub New(appLog As AppLog)
        Me.AppLog = appLog
    End Sub

    ''' <summary>
    ''' The log to which this view model is bound.
    ''' </summary>
    Public Property AppLog As AppLog
        Get
            Return _AppLog
        End Get
        Set(value As AppLog)
            ' Assigning the log already bound does nothing. Any other value resets the displayed
            ' list.
            If _AppLog Is Nothing OrElse Not _AppLog.Equals(value) Then
                _AppLog = value
                RecentItems?.Clear()
                If _AppLog IsNot Nothing Then
                    ' The copied items are not trimmed to MaxRecentItemCount until the next timer
                    ' tick.
                    RecentItems.AddRange(_AppLog.RecentItems.ToList())
                End If
                NotifyPropertyChanged(NameOf(AppLog))
            End If
        End Set
    End Property
    ''' <summary>
    ''' WithEvents moves the Handles subscriptions to each newly assigned log, so a replaced log
    ''' stops feeding this view model.
    ''' </summary>
    WithEvents _AppLog As AppLog

    Private Sub _AppLog_ItemAdded(sender As AppLog, item As AppLogItemStruct) Handles _AppLog.ItemAdded
        ' Skips items whose date was never set, such as default struct values.
        If item.ItemDateTime <> Nothing Then
            _NewItems.Enqueue(item)
            _DispatcherTimer.Start()
        End If
    End Sub

    Private Sub _AppLog_ItemsAdded(sender As AppLog, items As List(Of AppLogItemStruct)) Handles _AppLog.ItemsAdded
        If items IsNot Nothing Then
            ' ToList copies the list, so the sender can change its own list while this loop runs.
            For Each item In items.ToList()
                _AppLog_ItemAdded(sender, item)
            Next
        End If
    End Sub

    ''' <summary>
    ''' An observable collection of recent items in the model. Items is this collection are expected to be removed as new items are added to reflect the number of recent items that is currently desired. See MaxRecentItemCount.
    ''' </summary>
    Public ReadOnly Property RecentItems As New ObservableCollection(Of AppLogItemStruct)
    Private ReadOnly _NewItems As New ConcurrentQueue(Of AppLogItemStruct)

    Private WithEvents _DispatcherTimer As New DispatcherTimer With {
        .Interval = TimeSpan.FromMilliseconds(250)
    }

    Private Sub _DispatcherTimer_Tick(sender As Object, e As EventArgs) Handles _DispatcherTimer.Tick
        ' Stopped first and restarted only if items arrived during the drain, so an idle log does
        ' not keep ticking.
        _DispatcherTimer.Stop()
        If _NewItems Is Nothing Then Return
        ' The trim runs before the batch is added, so the count can exceed the maximum by up to
        ' one batch. With a maximum of 3000 and 3000 items shown, five queued items leave 3004.
        While RecentItems.Count >= _MaxRecentItemCount
            RecentItems.RemoveAt(0)
        End While
        Dim item As New AppLogItemStruct
        While Not _NewItems.IsEmpty

            If _NewItems.TryDequeue(item) Then
                RecentItems.Add(item)
            End If
        End While
        If Not _NewItems.IsEmpty Then
            _DispatcherTimer.Start()
        End If
    End Sub

    Private Const DEF_MAX_HISTORYITEMS_COUNT As Integer = 3000
    Private _MaxRecentItemCount As Integer = DEF_MAX_HISTORYITEMS_COUNT

    ''' <summary>
    ''' Maximum number of recent log items to retain in the view model. Default is 3000.
    ''' </summary>
    Public Property MaxRecentItemCount As Integer
        Get
            Return _MaxRecentItemCount
        End Get
        Set(value As Integer)
            ' Values below 1 become 1. Lowering the limit takes effect at the next tick.
            value = Max(value, 1)
            If Not _MaxRecentItemCount.Equals(value) Then
                _MaxRecentItemCount = value
                NotifyPropertyChanged(NameOf(MaxRecentItemCount))
            End If
        End Set
    End Property

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                _DispatcherTimer?.Stop()
                _DispatcherTimer = Nothing
                ' Unhooks the log's events and clears RecentItems.
                AppLog = Nothing
                RecentItems?.Clear()
                Dim item As New AppLogItemStruct
                While _NewItems.TryDequeue(item)
                End While
            End If
            Me.disposedValue = True
        End If
    End Sub

    'This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
