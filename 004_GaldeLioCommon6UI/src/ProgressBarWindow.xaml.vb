' A WPF progress window that exposes a ProgressClass, an optional string event log, a
' cancel-button caption and an optional CancellationTokenSource as bindable properties, raising
' PropertyChanged from each setter only when the value actually changes. On load it takes its
' number formatting language from the current thread culture and centres itself over its owner.
' The cancel button flags the Progress object and cancels any attached token source. Closing the
' window empties and releases the event log.
Imports System.ComponentModel
Imports System.Threading
Imports System.Windows
Imports System.Windows.Markup
Imports Telerik.Windows.Controls

Public Class ProgressBarWindow
    Implements INotifyPropertyChanged

#Region "INotifyPropertyChanged"
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Protected Friend lets derived windows and other code in this assembly raise change
    ''' notifications for the bindings.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub
#End Region

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Progress = New ProgressClass()

    End Sub

    Private ReadOnly _WindowWatcher As New Metrics.WindowWatcher(Me)


    Public Sub New(ByVal progress As ProgressClass)

        ' This call is required by the designer.
        InitializeComponent()


        ' Add any initialization after the InitializeComponent() call.
        Me.Progress = progress

    End Sub


    Private _Progress As ProgressClass

    Public Property Progress As ProgressClass
        Get
            Return _Progress
        End Get
        Set(value As ProgressClass)
            ' Setting the same instance again returns without notifying. Setting Nothing over an
            ' existing object still assigns and notifies, because Equals(Nothing) is False.
            If _Progress IsNot Nothing AndAlso _Progress.Equals(value) Then Return

            _Progress = value
            NotifyPropertyChanged("Progress")
        End Set
    End Property

    Private _ShowEventLog As Boolean

    Public Property ShowEventLog As Boolean
        Get
            Return _ShowEventLog
        End Get
        Set(value As Boolean)
            If _ShowEventLog.Equals(value) Then Return

            _ShowEventLog = value

            ' Turning the log on creates an empty collection only if none exists yet. Turning it
            ' off keeps the current entries.
            If _ShowEventLog AndAlso _EventLog Is Nothing Then
                EventLog = New Collections.ObjectModel.ObservableCollection(Of String)
            End If

            NotifyPropertyChanged("ShowEventLog")
        End Set
    End Property

    Private _EventLog As Collections.ObjectModel.ObservableCollection(Of String)

    Public Property EventLog As Collections.ObjectModel.ObservableCollection(Of String)
        Get
            Return _EventLog
        End Get
        Set(value As Collections.ObjectModel.ObservableCollection(Of String))
            If _EventLog IsNot Nothing AndAlso _EventLog.Equals(value) Then Return

            _EventLog = value
            NotifyPropertyChanged("EventLog")
        End Set
    End Property

#Region "Adding to Log"

    Public Sub AddToEventLog(ByVal text As String)
        ' The collection is created on demand inside the invoked delegate, so logging also works
        ' when ShowEventLog was never set.
        DispatchService.Invoke(Sub()
                                   If _EventLog Is Nothing Then
                                       EventLog = New Collections.ObjectModel.ObservableCollection(Of String)
                                   End If

                                   _EventLog.Add(text)
                               End Sub)
    End Sub

#End Region

    Private _WindowCenterer As HelperWpf.WindowCenterer

    ''' <summary>
    ''' Passing Nothing drops any current centring helper instead of creating one.
    ''' </summary>
    Public Sub SetCenteredOverElement(ByVal element As FrameworkElement)

        If element Is Nothing Then
            _WindowCenterer = Nothing
            Return
        End If

        _WindowCenterer = New HelperWpf.WindowCenterer(Me, element)

    End Sub

    Private Sub ProgressBarWindow_Loaded(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles Me.Loaded

        'Do this so that we can get formatting of numbers that is dependetn on the CurrentCulture correct.
        Me.Language = XmlLanguage.GetLanguage(Thread.CurrentThread.CurrentCulture.Name)

        ' This replaces any helper set earlier by SetCenteredOverElement with one that centres
        ' over Owner.
        _WindowCenterer = New HelperWpf.WindowCenterer(Me, Owner)
    End Sub

    Private Sub ProgressBarWindow_Closed(sender As Object, e As EventArgs) Handles Me.Closed

        ' The null-conditional covers a window whose log was never created. Setting the property
        ' afterwards also notifies the bindings.
        EventLog?.Clear()
        EventLog = Nothing

    End Sub

    Private Sub CancelButton_Click(sender As Object, e As RoutedEventArgs) Handles CancelButton.Click

        ' Only the exact default caption switches to "Cancelling", so a custom caption set by the
        ' caller is left as it is.
        If String.Equals("Cancel", CancelButtonCaption, StringComparison.InvariantCulture) Then CancelButtonCaption = "Cancelling"

        Progress.Cancel = True

        'Cancel the CancellationTokenSource if we use it.
        Try
            ' Any exception from Cancel, such as ObjectDisposedException on a source that was
            ' already disposed, is swallowed, so the click never fails after Progress.Cancel is
            ' set.
            CancellationTokenSource?.Cancel()
        Catch ex As Exception

        End Try


    End Sub

    Private _CancellationTokenSource As CancellationTokenSource

    <Obsolete("Consider using the CancellationTokenSource property on the Progress object instead.")>
    Public Property CancellationTokenSource As CancellationTokenSource
        Get
            Return _CancellationTokenSource
        End Get
        Set(value As CancellationTokenSource)
            If _CancellationTokenSource IsNot Nothing AndAlso _CancellationTokenSource.Equals(value) Then Return

            _CancellationTokenSource = value
            NotifyPropertyChanged("CancellationTokenSource")
        End Set
    End Property

    ''' <summary>
    ''' Starts as "Cancel", the value the click handler compares against before it switches the
    ''' caption.
    ''' </summary>
    Private _CancelButtonCaption As String = "Cancel"

    Public Property CancelButtonCaption As String
        Get
            Return _CancelButtonCaption
        End Get
        Set(value As String)
            If _CancelButtonCaption IsNot Nothing AndAlso _CancelButtonCaption.Equals(value) Then Return

            _CancelButtonCaption = value
            NotifyPropertyChanged("CancelButtonCaption")
        End Set
    End Property

End Class
