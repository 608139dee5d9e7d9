' Dialog for editing an hour-start item's presenters and viewing its change history, used either
' modally or non-modally. The public constructor supplies the databases, log and hour start.
' LoadInformationAsync then reads contacts, sorts them by name and assigns them to AllUsers. The
' AllUsers setter fills the presenter selector and pre-selects the hour's stored presenters.
' ProcessOk writes the selection back into HourStart.ShowPresenters, and IsNonModal decides
' whether it closes the window or sets DialogResult. Each property raises PropertyChanged only
' when its value actually changes, or when it was Nothing before.
Imports GaldeLio

Imports GaldeLio.Common6

Imports GaldeLio.Common6.UI
Imports GaldeLio.Common6.Metrics

Imports GaldeLio.Directory6

Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel
Imports System.Windows.Threading
Imports Telerik.Windows.Controls
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Threading

Namespace ScheduledLog

    Public Class EditHourStartWindow
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Protected Friend Sub NotifyPropertyChanged(propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub

        Private ReadOnly _WindowWatcher As New WindowWatcher(Me)

        Private _MyriadDatabase As MyriadDatabase
        Public Property MyriadDatabase() As MyriadDatabase
            Get
                Return _MyriadDatabase
            End Get
            Set(value As MyriadDatabase)
                ' When the field is Nothing, the value is always assigned and notified, even if
                ' the new value is Nothing too.
                If _MyriadDatabase Is Nothing OrElse Not _MyriadDatabase.Equals(value) Then
                    _MyriadDatabase = value
                    Me.NotifyPropertyChanged("MyriadDatabase")
                End If
            End Set
        End Property

        Private _StationId As Integer
        Public Property StationId As Integer
            Get
                Return _StationId
            End Get
            Set(value As Integer)
                If Not _StationId.Equals(value) Then
                    _StationId = value
                    Me.NotifyPropertyChanged("StationId")
                End If
            End Set
        End Property

        Private _Log As MyriadLog

        Private _DirectoryDatabase As DirectoryDatabase

        Public Property IsNonModal As Boolean

        Private _HourStart As ILog.HourStartItem
        Public Property HourStart() As ILog.HourStartItem
            Get
                Return _HourStart
            End Get
            Set(value As ILog.HourStartItem)
                If _HourStart Is Nothing OrElse Not _HourStart.Equals(value) Then
                    _HourStart = value
                    Me.NotifyPropertyChanged("HourStart")
                End If
            End Set
        End Property

        Private _AllUsers As List(Of Contact)
        Public Property AllUsers() As List(Of Contact)
            Get
                Return _AllUsers
            End Get
            Set(value As List(Of Contact))
                If _AllUsers Is Nothing OrElse Not _AllUsers.Equals(value) Then
                    _AllUsers = value
                    If _AllUsers IsNot Nothing Then
                        ' Inside the queued action the list is assigned before the pre-selection,
                        ' because UpdatePresentersFromAllUsers picks items out of that list.
                        DispatchService.InvokeAsync(
                            Sub()
                                Me.ShowPresenterComboBox.ItemsSource = _AllUsers
                                UpdatePresentersFromAllUsers()
                            End Sub)
                    End If
                    Me.NotifyPropertyChanged("AllUsers")
                End If
            End Set
        End Property

        Protected Overrides Sub OnSourceInitialized(e As EventArgs)
            If _
                TelerikMethods.Current.IsDarkTheme Then
                BackgroundColourManager.HookWindowForBackground(Me)
            End If
        End Sub

        ''' <summary>
        ''' Only the full constructor is available to other code, so a window always gets its
        ''' database, log and hour start.
        ''' </summary>
        Private Sub New()
            Me.InitializeComponent()
        End Sub

        Public Sub New(database As MyriadDatabase, log As MyriadLog, directory As DirectoryDatabase,
                       hourStart As ILog.HourStartItem)
            InitializeComponent()
            Me.MyriadDatabase = database
            ' The log's StationId is read here, so a Nothing log fails at construction.
            Me.StationId = log.StationId
            _Log = log
            _DirectoryDatabase = directory
            Me.HourStart = hourStart
        End Sub

        Private Overloads Sub Show()
            MyBase.Show()
        End Sub

        ''' <summary>
        ''' ProcessOk takes no argument, so any MediaItemViewModel passed as the command parameter
        ''' is ignored.
        ''' </summary>
        Private _OkCommand As New Prism.Commands.DelegateCommand(Of MediaItemViewModel)(AddressOf ProcessOk)

        Public ReadOnly Property OkCommand() As Prism.Commands.DelegateCommand(Of MediaItemViewModel)
            Get
                Return _OkCommand
            End Get
        End Property

        Public Cancelled As Boolean

        Private Sub ProcessOk()
            ' Once the user list is in the selector, the selection replaces the stored presenters
            ' entirely: a stored presenter is kept only if its contact was loaded and is still
            ' selected. Before that, the stored presenters stay as they are.
            If Me.ShowPresenterComboBox.ItemsSource IsNot Nothing Then
                Me.HourStart.ShowPresenters.Clear()
                For Each s As Contact In Me.ShowPresenterComboBox.SelectedItems
                    Me.HourStart.ShowPresenters.Add(s.Reference)
                Next
            End If

            Dim p As New Dictionary(Of String, String)
            Dim m As New Dictionary(Of String, Double)
            _WindowWatcher.TrackEvent("ProcessOk", p, m)
            _WindowWatcher.UserClickedOk()
            ' A modal window closes by getting DialogResult True, and a non-modal one has no
            ' dialog result, so it is closed directly.
            If IsNonModal Then
                Me.Close()
            Else
                Me.DialogResult = True
            End If
        End Sub

        Private Sub CancelButton_Click(sender As Object, e As RoutedEventArgs) Handles CancelButton.Click
            ' In modal mode this handler only records the cancel; it doesn't close the window or
            ' set DialogResult.
            Cancelled = True
            _WindowWatcher.UserClickedCancel()
            If IsNonModal Then
                Me.Close()
            End If
        End Sub

        Private Sub Me_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
            ' Without this, WPF formats bound dates and numbers with its default language instead
            ' of the thread's culture.
            Language = Markup.XmlLanguage.GetLanguage(Thread.CurrentThread.CurrentCulture.Name)
        End Sub

        Public Async Function LoadInformationAsync() As Task
            Dim tasks = New List(Of Task)

            ' With no directory database the task stays Nothing, WhenAll of the empty list
            ' finishes at once, and AllUsers is left unchanged.
            Dim loadUsersTask As Task(Of List(Of Contact)) = Nothing
            If _DirectoryDatabase IsNot Nothing Then
                loadUsersTask = _DirectoryDatabase.ReadContactsWithLoginNameAsync(True)
                tasks.Add(loadUsersTask)
            End If

            Await Task.WhenAll(tasks)

            If loadUsersTask IsNot Nothing Then
                ' Result does not block here, since the task already completed in WhenAll.
                Me.AllUsers =
                    (From a In loadUsersTask.Result
                     Order By a.Name
                     Select a).ToList
            End If
        End Function

        ''' <summary>
        ''' Runs only when both the user list and the hour start exist. Each stored presenter
        ''' selects the first contact whose Reference matches it, and a reference with no loaded
        ''' contact selects nothing.
        ''' </summary>
        Private Sub UpdatePresentersFromAllUsers()
            If Me.AllUsers IsNot Nothing AndAlso Me.HourStart IsNot Nothing Then
                If Me.HourStart.ShowPresenters IsNot Nothing Then
                    ' Clearing first means a second AllUsers assignment re-selects from scratch
                    ' instead of adding to the earlier selection.
                    Me.ShowPresenterComboBox.SelectedItems.Clear()
                    For Each sp In Me.HourStart.ShowPresenters
                        For Each c In Me.AllUsers
                            If c.Reference = sp Then
                                Me.ShowPresenterComboBox.SelectedItems.Add(c)
                                Exit For
                            End If
                        Next
                    Next
                End If
            End If
        End Sub

        Private _HistoryItems As List(Of EventItemViewModel)
        Public Property HistoryItems() As List(Of EventItemViewModel)
            Get
                Return _HistoryItems
            End Get
            Set(value As List(Of EventItemViewModel))
                ' Any new list instance notifies, even with the same contents, so the history view
                ' rebinds after each query.
                If _HistoryItems Is Nothing OrElse Not _HistoryItems.Equals(value) Then
                    _HistoryItems = value
                    Me.NotifyPropertyChanged("HistoryItems")
                End If
            End Set
        End Property

        Private Sub RefreshHistoryButton_Click(sender As Object, e As RoutedEventArgs) Handles RefreshHistoryButton.Click
            ' The refresh always queries by directory event station, not by the earlier-version
            ' station name path; errors are handled inside the report method.
            RunUserHistoryReportAsync(False)
        End Sub
    End Class
End Namespace
