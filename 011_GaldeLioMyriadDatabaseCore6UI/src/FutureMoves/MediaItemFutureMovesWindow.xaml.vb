Imports System.ComponentModel
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.FutureMoves
Imports GaldeLio.MyriadMediaEngineCore6

Namespace FutureMoves
''' <summary>
''' Lists the future moves of one media item, and adds, edits and deletes them through
''' <see cref="EditMediaItemFutureMoveWindow"/>. Call LoadMediaItemFutureMovesAsync before showing it.
''' </summary>
Public Class MediaItemFutureMovesWindow
Implements INotifyPropertyChanged

Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
    RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
End Sub

Private ReadOnly _MyriadDatabase As MyriadDatabase
Private _MediaItem As MediaItem

Private _FutureMoves As ObjectModel.ObservableCollection(Of MediaItemFutureMove)
Public Property FutureMoves() As ObjectModel.ObservableCollection(Of MediaItemFutureMove)
  Get
    Return _FutureMoves
  End Get
  Set(ByVal Value As ObjectModel.ObservableCollection(Of MediaItemFutureMove))
    _FutureMoves = Value
    NotifyPropertyChanged("FutureMoves")
  End Set
End Property

Private _SelectedFutureMove As MediaItemFutureMove
Public Property SelectedFutureMove() As MediaItemFutureMove
  Get
    Return _SelectedFutureMove
  End Get
  Set(ByVal Value As MediaItemFutureMove)
    _SelectedFutureMove = Value
    NotifyPropertyChanged("SelectedFutureMove")
  End Set
End Property

Public Sub New(ByVal database As MyriadDatabase)
  InitializeComponent()
  _MyriadDatabase = database
End Sub

''' <summary>
''' Reads the item's moves when the window opens, and closes it when the read fails.
''' </summary>
Public Sub New(ByVal database As MyriadDatabase, ByVal mediaId As Integer)
  Me.New(database)
  AddHandler Loaded, Async Sub(s, e) If Not Await LoadMediaItemFutureMovesAsync(mediaId) Then Close()
End Sub

''' <summary>
''' Reads the item and its moves; False when either read fails (the failure is shown).
''' </summary>
Public Async Function LoadMediaItemFutureMovesAsync(ByVal mediaId As Integer) As Task(Of Boolean)
  _MediaItem = _MyriadDatabase?.Media.ReadItem(mediaId, True)
  If _MediaItem Is Nothing Then Return False
  Title = MyriadDatabaseCore6.My.Resources.DatabaseResources.MediaItemFutureMovesText & " - " & _MediaItem.Summary
  Return Await ReadFutureMovesAsync()
End Function

Private Async Function ReadFutureMovesAsync() As Task(Of Boolean)
  Dim result = Await _MyriadDatabase.Media.ReadMediaItemFutureMovesAsync(_MediaItem.MediaId, Nothing)
  If result?.Result Is Nothing Then
    MessageBox.Show(If(result?.FailOrExceptionMessage, ""), ___BRGeneral.GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
    Return False
  End If
  FutureMoves = New ObjectModel.ObservableCollection(Of MediaItemFutureMove)(result.Result)
  Return True
End Function

Private Async Function EditFutureMoveAsync(ByVal futureMove As MediaItemFutureMove) As Task
  Dim win As New EditMediaItemFutureMoveWindow(_MyriadDatabase, _MediaItem) With {.Owner = Me}
  If Not Await win.LoadMediaItemFutureMovesAsync(futureMove) Then Return
  If win.ShowDialog() = True Then Await ReadFutureMovesAsync()
End Function

Private Async Sub AddButton_Click(sender As Object, e As RoutedEventArgs) Handles AddButton.Click
  Await EditFutureMoveAsync(New MediaItemFutureMove With {.MediaId = _MediaItem.MediaId})
End Sub

Private Async Sub EditButton_Click(sender As Object, e As RoutedEventArgs) Handles EditButton.Click
  If SelectedFutureMove IsNot Nothing Then Await EditFutureMoveAsync(SelectedFutureMove)
End Sub

Private Async Sub FutureMovesListView_MouseDoubleClick(sender As Object, e As Input.MouseButtonEventArgs) Handles FutureMovesListView.MouseDoubleClick
  If SelectedFutureMove IsNot Nothing Then Await EditFutureMoveAsync(SelectedFutureMove)
End Sub

Private Async Sub DeleteButton_Click(sender As Object, e As RoutedEventArgs) Handles DeleteButton.Click
  If SelectedFutureMove Is Nothing Then Return
  If MessageBox.Show(String.Format(MyriadDatabaseCore6.My.Resources.DatabaseResources.AreYouSureYouWantToDeleteValueFutureMoveQuestionText, SelectedFutureMove.Description), ___BRGeneral.GetApplicationTitle, MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) <> MessageBoxResult.Yes Then Return
  Dim result = Await _MyriadDatabase.Media.DeleteMediaItemFutureMoveAsync(SelectedFutureMove.Reference, _MediaItem.MediaId, True)
  If result?.FailOrExceptionMessage > "" Then
    MessageBox.Show(result.FailOrExceptionMessage, ___BRGeneral.GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
  End If
  Await ReadFutureMovesAsync()
End Sub

Private Sub CloseButton_Click(sender As Object, e As RoutedEventArgs) Handles CloseButton.Click
  Close()
End Sub

End Class
End Namespace
