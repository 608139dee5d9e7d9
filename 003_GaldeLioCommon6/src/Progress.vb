' Tracks a running job as an ordered list of ProgressItem actions, in which the last item is the
' "current" action whose caption, result and percentage callers read and write through the
' CurrentAction* properties. Writing any of these on an empty list first creates an item, so
' callers never need to add one before reporting. Changes reach bindings through
' INotifyPropertyChanged and reach code through the ActionAdded, caption and progress events.
' Setters call Forms.Application.DoEvents and ignore its errors, so a UI can repaint while the
' work runs on the UI thread. Cancel forwards to an optional CancellationTokenSource, and Started
' and Finished are one-way flags set by SetStarted and SetFinished.
Imports System.Threading
Imports System.Windows

Public Class ProgressClass
    Implements ComponentModel.INotifyPropertyChanged
    Public Event PropertyChanged As ComponentModel.PropertyChangedEventHandler Implements ComponentModel.INotifyPropertyChanged.PropertyChanged
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(propName))
    End Sub
    ''' <summary>
    ''' Like the other plain flags below, the setter raises PropertyChanged only when the value
    ''' really changes, so bindings are not refreshed by repeated writes of the same value.
    ''' </summary>
    Public Property ShowSuccess As Boolean
        Get
            Return _ShowSuccess
        End Get
        Set(value As Boolean)
            If Not _ShowSuccess.Equals(Value) Then
                _ShowSuccess = Value
                NotifyPropertyChanged("ShowSuccess")
            End If
        End Set
    End Property
    Private _ShowSuccess As Boolean

    Public Property MultiLine As Boolean
        Get
            Return _MultiLine
        End Get
        Set(value As Boolean)
            If Not _MultiLine.Equals(Value) Then
                _MultiLine = Value
                NotifyPropertyChanged("MultiLine")
            End If
        End Set
    End Property
    Private _MultiLine As Boolean

    Public Property MultiLineCaption As String
        Get
            Return _MultiLineCaption
        End Get
        Set(value As String)
            ' While the field is Nothing, any write is taken as a change, so assigning Nothing
            ' again still raises a notification.
            If _MultiLineCaption Is Nothing OrElse Not _MultiLineCaption.Equals(Value) Then
                _MultiLineCaption = Value
                NotifyPropertyChanged("MultiLineCaption")
            End If
        End Set
    End Property
    ''' <summary>
    ''' Shown until a caller sets its own text.
    ''' </summary>
    Private _MultiLineCaption As String = "Working..."

    Public Property ShowCancel As Boolean
        Get
            Return _ShowCancel
        End Get
        Set(value As Boolean)
            If Not _ShowCancel.Equals(Value) Then
                _ShowCancel = Value
                NotifyPropertyChanged("ShowCancel")
            End If
        End Set
    End Property
    Private _ShowCancel As Boolean

    Public Property SupportsStartedFinished As Boolean
        Get
            Return _SupportsStartedFinished
        End Get
        Set(value As Boolean)
            If Not _SupportsStartedFinished.Equals(Value) Then
                _SupportsStartedFinished = Value
                NotifyPropertyChanged("SupportsStartedFinished")
            End If
        End Set
    End Property
    Private _SupportsStartedFinished As Boolean

    Public ReadOnly Property Started As Boolean
        Get
            Return _Started
        End Get
    End Property
    Private _Started As Boolean

    ''' <summary>
    ''' The flag is never reset. The progress event is raised only when SupportsStartedFinished is
    ''' on, with the current percentage as both old and new value, but PropertyChanged("Started") is
    ''' raised either way.
    ''' </summary>
    Public Overridable Sub SetStarted()
        _Started = True
        If _SupportsStartedFinished Then
            Dim args As ProgressChangedEventArgs = New ProgressChangedEventArgs(ProgressReason.ReasonEnum.Started, CurrentActionProgress, CurrentActionProgress)
            RaiseEvent CurrentProgressChangedEvent(Me, args)
        End If
        NotifyPropertyChanged("Started")
    End Sub


    Public ReadOnly Property Finished As Boolean
        Get
            Return _Finished
        End Get
    End Property
    Private _Finished As Boolean

    ''' <summary>
    ''' Mirrors SetStarted, with the Finished reason and flag.
    ''' </summary>
    Public Overridable Sub SetFinished()
        _Finished = True
        If _SupportsStartedFinished Then
            Dim args As ProgressChangedEventArgs = New ProgressChangedEventArgs(ProgressReason.ReasonEnum.Finished, CurrentActionProgress, CurrentActionProgress)
            RaiseEvent CurrentProgressChangedEvent(Me, args)
        End If
        NotifyPropertyChanged("Finished")
    End Sub


    Public Property Cancel As Boolean
        Get
            Return _Cancel
        End Get
        Set(value As Boolean)
            If Not _Cancel.Equals(Value) Then
                _Cancel = Value
                ' Only a change to True cancels the token source, and a source assigned after
                ' Cancel is already True is not cancelled by this setter. Passing False to Cancel
                ' runs every registered callback before any exception is thrown, and that
                ' exception is swallowed here.
                If _Cancel Then
                    Try
                        _CancellationTokenSource?.Cancel(False)
                    Catch ex As Exception

                    End Try
                End If
                NotifyPropertyChanged("Cancel")
            End If
        End Set
    End Property
    Private _Cancel As Boolean

    ''' <summary>
    ''' Left out of JSON output, since a token source cannot be carried with the saved progress.
    ''' </summary>
    <Newtonsoft.Json.JsonIgnore()>
    Public Property CancellationTokenSource As System.Threading.CancellationTokenSource
        Get
            Return _CancellationTokenSource
        End Get
        Set(value As System.Threading.CancellationTokenSource)
            If _CancellationTokenSource Is Nothing OrElse Not _CancellationTokenSource.Equals(value) Then
                _CancellationTokenSource = value
                NotifyPropertyChanged("CancellationTokenSource")
            End If
        End Set
    End Property
    Private _CancellationTokenSource As CancellationTokenSource

    ''' <summary>
    ''' WithEvents lets _Actions_ItemPropertyChangedEvent receive property changes from the items
    ''' inside the collection.
    ''' </summary>
    Private WithEvents _Actions As TrulyObservableCollection(Of ProgressItem) = New TrulyObservableCollection(Of ProgressItem)
    Public ReadOnly Property Actions As TrulyObservableCollection(Of ProgressItem)
        Get
            Return _Actions
        End Get
    End Property

    Public Overridable Function AddAction() As Integer
        Return AddAction(New ProgressItem)
    End Function


    Public Overridable Function AddAction(newAction As String) As Integer
        Return AddAction(New ProgressItem(newAction))
    End Function
    ''' <summary>
    ''' Returns -1 for Nothing. Otherwise it returns the zero-based position of the new item. For
    ''' example, with 2 items already present, an unnumbered item gets SequenceIndex 3 (one-based)
    ''' and the call returns 2. An item that already has a non-zero SequenceIndex keeps it.
    ''' </summary>
    Public Overridable Function AddAction(newAction As ProgressItem) As Integer
        If newAction Is Nothing Then
            Return -1
        End If
        If newAction.SequenceIndex = 0 Then
            newAction.SequenceIndex = Actions.Count + 1
        End If
        ' When a WPF application is running, the add is marshalled to its dispatcher so that bound
        ' views see collection changes on their own thread. Invoke waits for the add, so
        ' Actions.Count below already includes the new item.
        If Application.Current IsNot Nothing Then
            Application.Current.Dispatcher.Invoke(
                Sub()
                    Actions.Add(newAction)
                End Sub)
        Else
            Actions.Add(newAction)
        End If
        ' The new item is now the last one, so all three current-action properties may have
        ' changed at once.
        NotifyPropertyChanged("CurrentActionSuccess")
        NotifyPropertyChanged("CurrentActionCaption")
        NotifyPropertyChanged("CurrentActionProgress")
        RaiseEvent ActionAdded(Me, newAction)
        RaiseEvent CurrentActionCaptionChangedEvent(Me, newAction.Caption)
        Try
            Forms.Application.DoEvents()
        Catch ex As Exception

        End Try

        Return Actions.Count - 1
    End Function

    Public Event ActionAdded(sender As ProgressClass, action As ProgressItem)
    ''' <summary>
    ''' Raised for a caption change on any item in the list, not only the last one.
    ''' </summary>
    Private Sub _Actions_ItemPropertyChangedEvent(sender As Object, e As ComponentModel.PropertyChangedEventArgs) Handles _Actions.ItemPropertyChangedEvent
        Dim pi As ProgressItem = TryCast(sender, ProgressItem)
        If pi IsNot Nothing AndAlso e.PropertyName = "Caption" Then
            RaiseEvent CurrentActionCaptionChangedEvent(Me, pi.Caption)
        End If
    End Sub
    Public Event CurrentActionCaptionChangedEvent(sender As ProgressClass, e As String)
    ''' <summary>
    ''' Reads and writes always target the last item. Writing to an empty list adds a new item
    ''' carrying the value, and writing "" to an empty list changes nothing, since the current value
    ''' is taken as "".
    ''' </summary>
    Public Property CurrentActionCaption As String
        Get
            If _Actions.Count = 0 Then
                Return ""
            Else
                Return Actions.Last.Caption
            End If
        End Get
        Set(value As String)
            Dim current As String
            If _Actions.Count = 0 Then
                current = ""
            Else
                current = Actions.Last.Caption
            End If

            If current Is Nothing OrElse Not current.Equals(value) Then
                If _Actions.Count = 0 Then
                    AddAction(New ProgressItem(value))
                Else
                    _Actions(_Actions.Count - 1).Caption = value
                End If
                NotifyPropertyChanged("CurrentActionCaption")
                Try
                    Forms.Application.DoEvents()
                Catch ex As Exception

                End Try

            End If
        End Set
    End Property

    ''' <summary>
    ''' On an empty list the getter reports None without adding an item.
    ''' </summary>
    Public Property CurrentActionSuccess As ProgressItem.SuccessEnum
        Get
            If _Actions.Count = 0 Then
                Return ProgressItem.SuccessEnum.None
            Else
                Return Actions.Last.Success
            End If
        End Get
        Set(value As ProgressItem.SuccessEnum)

            ' An empty list gets a blank item even if the new value is None, and in that case no
            ' change is raised because the blank item already holds None.
            Dim current As ProgressItem.SuccessEnum = ProgressItem.SuccessEnum.None
            If _Actions.Count = 0 Then
                AddAction(New ProgressItem)
            Else
                current = _Actions(_Actions.Count - 1).Success
            End If
            ' Enum aliases share values, so writing Completed when the item holds Success counts
            ' as no change.
            If Not current.Equals(value) Then
                _Actions(_Actions.Count - 1).Success = value
                NotifyPropertyChanged("CurrentActionSuccess")
                Try
                    Forms.Application.DoEvents()
                Catch ex As Exception

                End Try

            End If
        End Set
    End Property

    Public Event CurrentProgressChangedEvent As CurrentProgressChangedEventEventHandler

    ''' <summary>
    ''' The getter returns 0 when there are no actions.
    ''' </summary>
    Public Property CurrentActionProgress As Double
        Get
            If _Actions.Count = 0 Then
                Return 0
            Else
                Return _Actions.Last.Progress
            End If
        End Get
        Set(value As Double)

            Dim current As Double = 0
            If _Actions.Count = 0 Then
                ' As with the success setter, an empty item is added even when the value is 0, and
                ' then no event fires.
                AddAction()
            Else
                current = _Actions.Last.Progress
            End If
            If Not current.Equals(value) Then
                ' The args are built before the item is updated, so OldValue is the previous
                ' value. Moving from 40 to 55 gives OldValue 40 and NewValue 55, with the Progress
                ' reason.
                Dim args As ProgressChangedEventArgs = New ProgressChangedEventArgs(ProgressReason.ReasonEnum.Progress, current, value)
                _Actions(_Actions.Count - 1).Progress = value
                NotifyPropertyChanged("CurrentActionProgress")
                RaiseEvent CurrentProgressChangedEvent(Me, args)
                Try
                    Forms.Application.DoEvents()
                Catch ex As Exception

                End Try

            End If
        End Set
    End Property


    ''' <summary>
    ''' Takes a file stream's read or write progress (a percentage) as the current action's
    ''' progress.
    ''' </summary>
    Public Sub AddFileProgress(sender As Object, args As System.ComponentModel.ProgressChangedEventArgs)
        If args Is Nothing Then Return
        ' The integer percentage from the standard framework's ProgressChangedEventArgs becomes a
        ' Double. The nested class below of the same name is a separate type, which is why this
        ' parameter is fully qualified.
        CurrentActionProgress = args.ProgressPercentage
    End Sub

    ''' <summary>
    ''' Carries why the progress event fired along with the value before and after the change. For
    ''' Started and Finished both values are the same.
    ''' </summary>
    Public Class ProgressChangedEventArgs
        Inherits EventArgs
        Public Property OldValue As Double
        Public Property NewValue As Double
        Public Sub New(reason As ProgressReason.ReasonEnum, oldValue As Double, newValue As Double)
            Me.Reason = reason
            Me.OldValue = oldValue
            Me.NewValue = newValue
        End Sub
        Public Property Reason As ProgressReason.ReasonEnum

    End Class
    Public Delegate Sub CurrentProgressChangedEventEventHandler(sender As ProgressClass, e As ProgressChangedEventArgs)
    ''' <summary>
    ''' Gives the worker a way to hand a value back to whoever supplied the delegate. No
    ''' notification is raised when it changes.
    ''' </summary>
    <Newtonsoft.Json.JsonIgnore()>
    Public Property ProgressCallback As ProgressClass.ProgressCallbackDelegate
        Get
            Return _ProgressCallback
        End Get
        Set(value As ProgressClass.ProgressCallbackDelegate)
            If _ProgressCallback Is Nothing OrElse Not _ProgressCallback.Equals(value) Then
                _ProgressCallback = value
            End If
        End Set
    End Property
    Private _ProgressCallback As ProgressClass.ProgressCallbackDelegate
    Public Delegate Function ProgressCallbackDelegate(sender As ProgressClass, value As Object) As Boolean
    ''' <summary>
    ''' Returns False when no callback is set, otherwise whatever the callback returns, so False can
    ''' mean either "no callback" or the callback's own answer.
    ''' </summary>
    Public Function TriggerProgressCallback(valueToSend As Object) As Boolean
        If _ProgressCallback Is Nothing Then Return False
        Return _ProgressCallback(Me, valueToSend)
    End Function

    Public Sub New()        'Used primarily for viewing the Actions process when viewing historical actions

    End Sub


    Public Sub New(caption As String)
        Me.New()
        ' Goes through the caption setter, so a non-empty caption creates the first action.
        CurrentActionCaption = caption
    End Sub


    Public Sub New(caption As String, supportsStartedFinished As Boolean)
        Me.New()
        ' Set before the caption so the flag is already in place when the first action is added.
        Me.SupportsStartedFinished = supportsStartedFinished
        CurrentActionCaption = caption
    End Sub
End Class

''' <summary>
''' One step of a ProgressClass job. Every setter raises PropertyChanged only on a real change, and
''' EmitDefaultValue:=False keeps zero, Nothing and None members out of serialized output.
''' </summary>
Public Class ProgressItem
    Implements ComponentModel.INotifyPropertyChanged
    Public Event PropertyChanged As ComponentModel.PropertyChangedEventHandler Implements ComponentModel.INotifyPropertyChanged.PropertyChanged
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(propName))
    End Sub

    <Runtime.Serialization.DataMember(EmitDefaultValue:=False)>
    Public Property Caption As String
        Get
            Return _Caption
        End Get
        Set(value As String)
            ' A changed caption also reaches ProgressClass, which re-raises it as
            ' CurrentActionCaptionChangedEvent.
            If _Caption Is Nothing OrElse Not _Caption.Equals(value) Then
                _Caption = value
                NotifyPropertyChanged("Caption")
                Try
                    Forms.Application.DoEvents()
                Catch ex As Exception

                End Try

            End If
        End Set
    End Property
    Private _Caption As String

    <Runtime.Serialization.DataMember(EmitDefaultValue:=False)>
    Public Property Progress As Double
        Get
            Return _Progress
        End Get
        Set(value As Double)
            If Not _Progress.Equals(value) Then
                _Progress = value
                ' Notification is skipped while the new value is within 0.5 of the last reported
                ' one according to IsNumberNear, and the stored value is still updated. This keeps
                ' a stream of tiny file-progress steps from flooding bindings. Only reported
                ' values move _LastReportedProgress, so slow creep still gets reported once it has
                ' added up.
                If Not ModGeneral.IsNumberNear(_LastReportedProgress, _Progress, 0.5) Then
                    _LastReportedProgress = _Progress
                    NotifyPropertyChanged("Progress")
                    ' Message pumping is also limited to at most once every half second. The field
                    ' starts at DateTime.MinValue, so the first reported change always pumps.
                    If DateTime.UtcNow > _LastProgressDoEventsUtc.AddSeconds(0.5) Then
                        _LastProgressDoEventsUtc = DateTime.UtcNow
                        Try
                            Forms.Application.DoEvents()
                        Catch ex As Exception

                        End Try

                    End If
                End If
            End If
        End Set
    End Property
    Private _Progress As Double
    ''' <summary>
    ''' Starts at -1 rather than 0, so the first change is compared against a value that was never
    ''' reported, not against the default 0.
    ''' </summary>
    Private _LastReportedProgress As Double = -1

    Private _LastProgressDoEventsUtc As DateTime

    <Runtime.Serialization.DataMember(EmitDefaultValue:=False)>
    Public Property ReferenceID As Integer
        ''' <summary>Allows us to set this to the ID of another object's record for later reference.</summary>
        Get
            Return _ReferenceID
        End Get
        Set(value As Integer)
            If Not _ReferenceID.Equals(value) Then
                _ReferenceID = value
                NotifyPropertyChanged("ReferenceID")
            End If
        End Set
    End Property
    Private _ReferenceID As Integer

    <Runtime.Serialization.DataMember(EmitDefaultValue:=False)>
    Public Property SequenceIndex As Integer
        ''' <summary>Allow us to re-sort the list of items as desired such as if it is multithreaded.  The List.Add() fills in a 1 based, non-zero value, SequenceIndex.</summary>
        Get
            Return _SequenceIndex
        End Get
        Set(value As Integer)
            If Not _SequenceIndex.Equals(value) Then
                _SequenceIndex = value
                NotifyPropertyChanged("SequenceIndex")
            End If
        End Set
    End Property
    Private _SequenceIndex As Integer

    ''' <summary>
    ''' Aliases share the three base values: None 0, Success 1, Failed 2. The next unaliased member
    ''' follows the last alias, so InProgress is 3 (Working is also 3), WorkingButNotParted 4,
    ''' Cancelled 5, Indeterminate 6, Incomplete 7 and Unknown 8. Converting an aliased value to
    ''' text may yield any of the names that share it.
    ''' </summary>
    Public Enum SuccessEnum
        None
        Success
        Failed
        ' Names callers use for the three results above
        NotSet = None
        Successful = Success
        Succeeded = Success
        DoneSuccessful = Success
        Complete = Success
        Completed = Success
        OK = Success
        Optimal = Success
        Yes = Success
        [True] = Success
        _Success = Success
        Fail = Failed
        Failure = Failed
        [Error] = Failed
        DoneFailed = Failed
        No = Failed
        [False] = Failed
        _Failed = Failed
        ' States between start and result
        InProgress
        Working = InProgress
        WorkingButNotParted
        Cancelled
        Indeterminate
        Incomplete
        Unknown
    End Enum

    <Runtime.Serialization.DataMember(EmitDefaultValue:=False)>
    Public Property Success As SuccessEnum
        Get
            Return _Success
        End Get
        Set(value As SuccessEnum)
            If Not _Success.Equals(value) Then
                _Success = value
                NotifyPropertyChanged("Success")
                Try
                    Forms.Application.DoEvents()
                Catch ex As Exception

                End Try

            End If
        End Set
    End Property
    ''' <summary>
    ''' None is 0, so an item that has not been given a result is omitted from serialized output.
    ''' </summary>
    Private _Success As SuccessEnum = ProgressItem.SuccessEnum.None

    Public Sub New()
        ' Necessary for deserialization
    End Sub
    Public Sub New(newCaption As String)
        Me.Caption = newCaption
    End Sub
End Class
