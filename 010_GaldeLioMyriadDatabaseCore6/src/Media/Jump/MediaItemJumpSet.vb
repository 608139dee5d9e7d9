' Pages a list of media jump items for binding, loads them from an XML file of "jump" elements and
' saves them back to one. Changes to the item collection or to the page size recompute the page
' count and clamp the current page. Moving to another page raises a cancellable changing event and
' refreshes the captions, the current slice and the state of the Prism previous/next commands.
' Watching can be switched on for the loaded file: each change restarts a 100 ms one-shot timer,
' and when the timer elapses the file is reloaded, so a burst of writes causes one reload.
' Watching targets _Filename, so LoadFromFile should set it before IsWatchingFile is turned on.
Imports System.ComponentModel
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.MyriadCore6
Imports DbCoreShared

Namespace Media.Jump
Public Class MediaItemJumpSet
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Handlers of OnPageChanging set Cancel to True to keep the current page; the same instance is
    ''' then passed to OnPageChanged.
    ''' </summary>
    Public Class PageChangingEventArgs
        Inherits EventArgs

        Public CurrentPage, NewPage As Integer
        Public Cancel As Boolean

        Public Sub New(currentPage As Integer, newPage As Integer)
            Me.CurrentPage = currentPage
            Me.NewPage = newPage
        End Sub

    End Class
    ''' <summary>
    ''' Records usage metrics, used by LoadFromFile after a successful load.
    ''' </summary>
    Private _Metrics As New ObjectWatcher(Me)

    Public Sub New()

    End Sub
    Public Sub New(setType As MediaItemJumpSetTypeEnum)
        Me.SetType = setType
    End Sub

    Private _SetType As MediaItemJumpSetTypeEnum
    Public Property SetType As MediaItemJumpSetTypeEnum
        Get
            Return _SetType
        End Get
        Private Set(value As MediaItemJumpSetTypeEnum)
            If Not _SetType.Equals(value) Then
                _SetType = value
                NotifyPropertyChanged("SetType")
            End If
        End Set
    End Property

    Private WithEvents _Items As New ObjectModel.ObservableCollection(Of MediaJumpItemViewModel)
    Public Event OnPageChanging(sender As MediaItemJumpSet, e As PageChangingEventArgs)
    Public Event OnPageChanged(sender As MediaItemJumpSet, e As PageChangingEventArgs)
    Public ReadOnly Property Items As ObjectModel.ObservableCollection(Of MediaJumpItemViewModel)
        Get
            Return _Items
        End Get
    End Property
    ''' <summary>
    ''' Every add, remove or clear recomputes the page count, so loading a file recomputes it once
    ''' per item added.
    ''' </summary>
    Private Sub _Items_CollectionChanged(sender As Object, e As Specialized.NotifyCollectionChangedEventArgs) Handles _Items.CollectionChanged
        UpdatePageCount()
    End Sub
    Private _MaxItemsPerPage As Integer = 5
    Public Property MaxItemsPerPage As Integer
        Get
            Return _MaxItemsPerPage
        End Get
        Set(value As Integer)
            If Not _MaxItemsPerPage.Equals(value) Then
                _MaxItemsPerPage = value
                NotifyPropertyChanged("MaxItemsPerPage")
                UpdatePageCount()
            End If
        End Set
    End Property
    Private _NumberPages As Integer = 1
    Public Property NumberPages As Integer
        Get
            Return _NumberPages
        End Get
        Private Set(value As Integer)
            If Not _NumberPages.Equals(value) Then
                _NumberPages = value
                NotifyPropertyChanged("NumberPages")
            End If
        End Set
    End Property
    Private Sub UpdatePageCount()
        ' Max keeps the divisor at least 1 when the page size is zero or negative; for example, 12
        ' items at 5 per page gives Ceiling(2.4) = 3 pages, while an empty list gives 0 pages.
        NumberPages = Math.Ceiling(Items.Count / Max(MaxItemsPerPage, 1))
        ' Assigning through the property re-clamps the index and, even when it is unchanged,
        ' re-raises the slice, caption and command notifications, because those run outside the
        ' setter's equality check.
        CurrentPageIndex = CurrentPageIndex.ToRange(0, NumberPages - 1)
    End Sub
    Private _CurrentPageIndex As Integer = 0
    Public Property CurrentPageIndex As Integer
        Get
            Return _CurrentPageIndex
        End Get
        Set(value As Integer)
            ' The request is clamped before it is compared; for example, asking for page 7 when
            ' there are 3 pages moves to index 2.
            value = value.ToRange(0, NumberPages - 1)
            If Not _CurrentPageIndex.Equals(value) Then
                Dim pageChangingArgs As New PageChangingEventArgs(_CurrentPageIndex, value)
                RaiseEvent OnPageChanging(Me, pageChangingArgs)
                ' A cancelled change also skips every notification below, because Exit Property
                ' leaves the setter.
                If pageChangingArgs.Cancel Then Exit Property
                _CurrentPageIndex = value
                NotifyPropertyChanged("CurrentPageIndex")
                RaiseEvent OnPageChanged(Me, pageChangingArgs)
            End If
            ' These run whenever the setter is not cancelled, even if the index is unchanged,
            ' because a new item count or page size can change the slice and captions of the same
            ' page.
            NotifyPropertyChanged("CurrentPageItems")

            NotifyPropertyChanged("PreviousPageCaption")
            NotifyPropertyChanged("NextPageCaption")
            PreviousPageCommand.RaiseCanExecuteChanged()
            NotifyPropertyChanged("IsPreviousPageEnabled")
            NextPageCommand.RaiseCanExecuteChanged()
            NotifyPropertyChanged("IsNextPageEnabled")
        End Set
    End Property
    Public ReadOnly Property CurrentPageItems As ObjectModel.ObservableCollection(Of MediaJumpItemViewModel)
        Get
            ' Each read builds a new collection; for example, index 2 at 5 per page skips 10 items
            ' and takes up to 5. Bound views pick up new contents only through the
            ' CurrentPageItems notification.
            Return New ObjectModel.ObservableCollection(Of MediaJumpItemViewModel)(Me._Items.Skip(CurrentPageIndex * MaxItemsPerPage).Take(MaxItemsPerPage).ToList)
        End Get
    End Property


    Private _PreviousPageCommand As New Prism.Commands.DelegateCommand(AddressOf ExecutePreviousPage, AddressOf PreviousPageEnabled)
    Public ReadOnly Property PreviousPageCommand As Prism.Commands.DelegateCommand
        Get
            Return _PreviousPageCommand
        End Get
    End Property
    Public Function PreviousPageEnabled() As Boolean
        Return _CurrentPageIndex > 0
    End Function
    Public ReadOnly Property IsPreviousPageEnabled As Boolean
        Get
            Return PreviousPageEnabled()
        End Get
    End Property

    Private Sub ExecutePreviousPage()
        CurrentPageIndex -= 1
    End Sub

    Public ReadOnly Property PreviousPageCaption As String
        Get
            If _CurrentPageIndex > 0 Then
                ' Gives the 1-based item range of the previous page; for example, index 2 at 5 per
                ' page gives "6-10".
                Return String.Format("{0}-{1}", ((_CurrentPageIndex - 1) * _MaxItemsPerPage + 1).ToString, (_CurrentPageIndex * _MaxItemsPerPage).ToString)
            End If
            ' A single space is returned rather than an empty string when there is no previous
            ' page.
            Return " "
        End Get
    End Property

    Private _NextPageCommand As New Prism.Commands.DelegateCommand(AddressOf ExecuteNextPage, AddressOf NextPageEnabled)
    Public ReadOnly Property NextPageCommand As Prism.Commands.DelegateCommand
        Get
            Return _NextPageCommand
        End Get
    End Property
    Public Function NextPageEnabled() As Boolean
        Return _CurrentPageIndex < _NumberPages - 1
    End Function
    Public ReadOnly Property IsNextPageEnabled As Boolean
        Get
            Return NextPageEnabled()
        End Get
    End Property

    Private Sub ExecuteNextPage()
        CurrentPageIndex += 1
    End Sub

    Public ReadOnly Property NextPageCaption As String
        Get
            If _CurrentPageIndex < _NumberPages - 1 Then
                ' Min caps the end of the range at the item count on a short last page; for
                ' example, 12 items at 5 per page on index 0 gives "6-10", and on a 4-page set at
                ' index 1 it would cap at the count.
                Return String.Format("{0}-{1}", ((_CurrentPageIndex + 1) * _MaxItemsPerPage + 1).ToString, (Min((_CurrentPageIndex + 2) * _MaxItemsPerPage, _Items.Count)).ToString)
            End If
            Return " "
        End Get
    End Property

    Private _Filename As String = ""
    Public ReadOnly Property Filename As String
        Get
            Return _Filename
        End Get
    End Property

    ''' <summary>
    ''' The items are cleared and the filename is recorded before the existence check, so a missing
    ''' file leaves an empty set whose Filename still points at it. The method returns False when
    ''' the file is missing and on any read or parse error.
    ''' </summary>
    Public Function LoadFromFile(filename As String) As Boolean
        _Items.Clear()
        _Filename = filename
        If Not CheckFileExists(filename) Then Return False
        Try
            ' The share flags let other processes keep writing to the file, or delete it, while it
            ' is being read.
            Using fs = IO.File.Open(filename, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read Or IO.FileShare.Write Or IO.FileShare.Delete)
                Dim doc = XDocument.Load(fs)

                ' Descendants matches "jump" elements at any depth, not only the direct children
                ' of the root.
                For Each e In doc.Descendants(XName.Get("jump")).Select(Function(j) j)
                    If e IsNot Nothing Then
                        ' Missing settings fall back to an empty caption, media id 0 and an empty
                        ' image key.
                        Dim jumpItem = New MediaJumpItem With {
                            .Caption = XmlFn.ReadSettingFromXml(e, "caption", ""),
                            .MediaId = XmlFn.ReadSettingFromXml(Of Integer)(e, "mediaId", 0),
                            .ImageKey = XmlFn.ReadSettingFromXml(e, "imageKey", "")
                        }
                        _Items.Add(New MediaJumpItemViewModel(jumpItem))
                    End If
                Next

                _Metrics.TrackEvent("LoadFromFile", GetPropertiesFromPairsArray({"setType", SetType.ToString}), New Dictionary(Of String, Double) From {{"jumpCount", _Items.Count}})
                Return True
            End Using
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Reloads from the last loaded filename. It is called by the reload timer, so it then runs on
    ''' the timer's thread.
    ''' </summary>
    Public Sub RefreshFromFile()
        LoadFromFile(_Filename)
    End Sub

    Public Function SaveToFile(filename As String) As Common6.BooleanResult
        ' The watching state is captured before it is turned off, so the Finally block can turn it
        ' back on whether or not the save succeeds.
        Dim restartFileWatcher = _IsWatchingFile
        Try
            ' The watcher is suspended only when overwriting the watched file, so that this save
            ' does not trigger a reload of itself.
            If filename.Equals(_Filename) And _IsWatchingFile Then
                IsWatchingFile = False
            End If
            ' Writes a jumpSet root with one jump element per item, holding the caption, mediaId
            ' and imageKey settings under the names LoadFromFile reads.
            Dim doc = New XElement(XName.Get("jumpSet"))
            doc.Add(_Items.Select(
                    Function(j)
                        Dim stream = New XElement(XName.Get("jump"))
                        stream.Add(XmlFn.ToXElement(j.JumpItem.Caption, "caption"))
                        stream.Add(XmlFn.ToXElement(j.JumpItem.MediaId, "mediaId"))
                        stream.Add(XmlFn.ToXElement(j.JumpItem.ImageKey, "imageKey"))
                        Return stream
                    End Function))
            doc.Save(filename)
            Return Common6.BooleanResult.TrueResult
        Catch ex As Exception
            'Log
            Dim errorMessage As String = ___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.SavingFavouritesTo0Text, filename), ex, True, False)
            ' On failure the result carries the exception and the reported message; the Finally
            ' block still restores watching.
            Return New Common6.BooleanResult(ex) With {.FailMessage = errorMessage}
        Finally
            If restartFileWatcher Then
                IsWatchingFile = True
            End If
        End Try
    End Function

    Private _IsWatchingFile As Boolean
    Public Property IsWatchingFile As Boolean
        Get
            Return _IsWatchingFile
        End Get
        Set(value As Boolean)
            If Not _IsWatchingFile.Equals(value) Then
                If value Then
                    If _FileWatcher IsNot Nothing Then
                        ' An existing watcher is reused only if its directory, a backslash and its
                        ' filter rebuild the current _Filename; otherwise it is stopped and
                        ' dropped, so the watcher follows the most recently loaded file.
                        If Not (_FileWatcher.Path & "\" & _FileWatcher.Filter) = _Filename Then
                            _FileWatcher.EnableRaisingEvents = False
                            _FileWatcher = Nothing
                        End If
                    End If
                    If _FileWatcher Is Nothing Then

                        Try
                            ' If the path cannot be split or watched, for example an empty
                            ' filename or a missing directory, the constructor throws and watching
                            ' stays off without raising a change notification.
                            _FileWatcher = New IO.FileSystemWatcher(IO.Path.GetDirectoryName(_Filename), IO.Path.GetFileName(_Filename))
                        Catch ex As Exception
                            _IsWatchingFile = False
                            Exit Property
                        End Try

                    End If
                    _FileWatcher.EnableRaisingEvents = True
                Else
                    If _FileWatcher IsNot Nothing Then
                        _FileWatcher.EnableRaisingEvents = False
                    End If
                End If
                _IsWatchingFile = value
                NotifyPropertyChanged("IsWatchingFile")
            End If
        End Set
    End Property
    Private WithEvents _FileWatcher As IO.FileSystemWatcher
    ''' <summary>
    ''' Each Changed event stops and restarts the same one-shot 100 ms timer, so the reload runs 100
    ''' ms after the last write of a burst. The lock is needed because watcher events and timer
    ''' callbacks arrive on pool threads.
    ''' </summary>
    Private Sub _FileWatcher_Changed(sender As Object, e As IO.FileSystemEventArgs) Handles _FileWatcher.Changed
        SyncLock _ReloadFileTimerLock
            If _ReloadFileTimer Is Nothing Then
                _ReloadFileTimer = New Timers.Timer(100) With {.AutoReset = False}
            Else
                _ReloadFileTimer.Stop()
            End If
            _ReloadFileTimer.Start()
        End SyncLock
    End Sub
    Private Sub _FileWatcher_Deleted(sender As Object, e As IO.FileSystemEventArgs) Handles _FileWatcher.Deleted

    End Sub
    Private WithEvents _ReloadFileTimer As Timers.Timer
    Private ReadOnly _ReloadFileTimerLock As New Object
    ''' <summary>
    ''' The timer is cleared under the lock before the reload, so a change that arrives during the
    ''' reload creates a new timer. The reload itself runs outside the lock.
    ''' </summary>
    Private Sub _ReloadFileTimer_Elapsed(sender As Object, e As Timers.ElapsedEventArgs) Handles _ReloadFileTimer.Elapsed
        SyncLock _ReloadFileTimerLock
            If _ReloadFileTimer IsNot Nothing Then _ReloadFileTimer.Stop()
            _ReloadFileTimer = Nothing
        End SyncLock
        RefreshFromFile()
    End Sub

#Region "Implement INotifyPropertyChanged Event"
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Trigger Property Changed - all subproperites can call this to pass up various changes of state
    ''' </summary>
    ''' <param name="propName"></param>
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub
#End Region

End Class
End Namespace
