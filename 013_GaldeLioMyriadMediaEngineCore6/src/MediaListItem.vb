Imports System.ComponentModel
Imports System.Runtime.Serialization

''' <summary>
''' Wraps one MediaItem with the way it plays in the list (full, hook, section or pause). A
''' pause is the only type that may have no media. Property changes on the wrapped MediaItem are
''' bubbled up as ImpactLength changes.
''' </summary>
<DataContract()>
Public Class MediaListItem
    Implements ComponentModel.INotifyPropertyChanged

#Region " PropertyChanged event interfrace bindings "
    ''' <summary>
    ''' Fired when the value of a property in this object instance changes.
    ''' </summary>
    ''' <param name="sender">Details of which object in the heirarchy has changed (and so caused the bubbled event) is defined by the sender being an object.</param>
    ''' <param name="e">The details of the property that has changed is defined by the PropertyChangedEventArgs.</param>
    ''' <remarks>
    ''' This event (or the interface implementation that allows this event to be raised) is required so that controls that can be bound to a property in this object instance
    ''' (e.g. a textbox accessing a value property) can have their values updated when the property itself is changed.
    ''' 
    ''' A controls binding notifies it is the receiver of changed events by adding an event hook (AddHandler) delegated to run a method to 
    ''' handle the event and update the control.
    ''' 
    ''' The event is "raised" by calling Me.NotifyPropertyChanged("PropertyName") each time the property is changed.
    ''' </remarks>
    Public Event PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements ComponentModel.INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' The sender is always this list item, even when the change started on the wrapped
    ''' MediaItem.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub
#End Region

    ''' <summary>
    ''' Fired for a NotifyPropertyChanged("MediaItem") event, and trapped internally.
    ''' </summary>
    ''' <param name="sender">The object on which the Event is being raised (i.e. the property name) (this should always be the MediaListItem instance).</param>
    ''' <param name="e">TheProperties.Settings event argumentse argument passed in as part of the event implementation.</param>
    ''' <remarks>This event is used to implement bubbling of events to the MediaListItem subscribers.</remarks>

    Private WithEvents _MediaItem As MediaItem 'Must be WithEvents, because binding is to the media object, not the medialistitem
    ''' <summary>
    ''' ListItemType has Order 0, so it is written before this member and the other data
    ''' members.
    ''' </summary>
    <DataMember(Order:=1)>
    Public Property MediaItem() As MediaItem
        Get
            Return _MediaItem
        End Get
        Set(value As MediaItem)
            ' This is a reference comparison. IsValid is raised here because it depends on
            ' whether media is present. Assigning the WithEvents field moves the
            ' PropertyChanged handler to the new item.
            If _MediaItem IsNot value Then
                _MediaItem = value
                NotifyPropertyChanged("MediaItem")
                NotifyPropertyChanged("IsValid")
                NotifyPropertyChanged("ImpactLength")
                NotifyPropertyChanged("ExtroLength")
            End If
        End Set
    End Property

    Private _LogReference As Integer
    <DataMember(Order:=2)>
    Public Property LogReference() As Integer
        Get
            Return _LogReference
        End Get
        Set(value As Integer)
            If Not _LogReference.Equals(value) Then
                _LogReference = value
                NotifyPropertyChanged("LogReference")
            End If
        End Set
    End Property

    Private _SchedulerReference As String
    <DataMember(Order:=3)>
    Public Property SchedulerReference() As String
        Get
            Return _SchedulerReference
        End Get
        Set(value As String)
            ' When the current value is Nothing, the setter always assigns and notifies, even
            ' when the new value is also Nothing.
            If _SchedulerReference Is Nothing OrElse Not _SchedulerReference.Equals(value) Then
                _SchedulerReference = value
                NotifyPropertyChanged("SchedulerReference")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The type of playback for the media item within the media list.
    ''' </summary>
    ''' <remarks>
    ''' This property is exposed so that the media list can manipulate the basic make-up of the media list,
    ''' rather than allowing an implied character of the media item to be changed (i.e. 
    ''' changing the media item from a full length to a hook length). However, it is used
    ''' by the media list controllers to do this. The implied hook and extended hook block types are derived.
    ''' </remarks>
    <Flags()>
    Public Enum ListItemTypeEnum
        ''' <summary>
        ''' Pause is zero, so it can't be tested with And; compare for equality instead. The
        ''' other values are single bits and may be combined. ImpactLength and ExtroLength check
        ''' Section first, then Full, then Hook.
        ''' </summary>
        Pause = 0
        Full = 1 'NOT CURRENTLY BEING PASSED AS SVG's
        Hook = 2
        Separator = 4
        ExtendedHook = 8
        Section = 16
        ' Other names the callers give these types.
        Blank = Pause
        _Pause = Pause
        [Single] = Full
        MediaItem = Full
        HookItem = Hook
    End Enum
    ''' <summary>
    ''' New() items start as Full. DataContractSerializer does not run field initializers, so
    ''' deserialized items depend on the stored ListItemType.
    ''' </summary>
    Private _ListItemType As ListItemTypeEnum = ListItemTypeEnum.Full
    <DataMember(Order:=0)>
    Public Property ListItemType() As ListItemTypeEnum
        Get
            Return _ListItemType
        End Get
        Set(value As ListItemTypeEnum)
            ' ImpactLength, ExtroLength, IsValid and IsPause all derive from the type, so all are raised with it.
            If Not _ListItemType.Equals(value) Then
                _ListItemType = value
                NotifyPropertyChanged("ListItemType")
                NotifyPropertyChanged("ImpactLength")
                NotifyPropertyChanged("ExtroLength")
                NotifyPropertyChanged("IsValid")
                NotifyPropertyChanged("IsPause")
            End If
        End Set
    End Property

    Public ReadOnly Property IsPause() As Boolean
        Get
            Return _ListItemType = ListItemTypeEnum.Pause
        End Get
    End Property

    Public ReadOnly Property IsValid() As Boolean
        Get
            ' A Pause with no media is valid, and so is any type once media is set, including
            ' a Pause that carries media.
            Return (_MediaItem Is Nothing AndAlso _ListItemType = ListItemTypeEnum.Pause) OrElse (_MediaItem IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' The median length of this item in a playlist - i.e. how it occupies playlist space.
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property ImpactLength As TimeSpan
        Get
            ' With no media this returns zero for every type, pauses included.
            If _MediaItem Is Nothing Then Return TimeSpan.Zero
            With _MediaItem
                ' A section's length is trimmed by 0.25 s and floored at zero. For example, a
                ' 10 s section gives 9.75 s and a 0.1 s section gives 0. Without
                ' SectionTiming, a Section flag falls through to the Full and Hook tests.
                If (_ListItemType And ListItemTypeEnum.Section) <> 0 AndAlso SectionTiming IsNot Nothing Then
                    Return TimeSpan.FromSeconds(Math.Max(0, SectionTiming.Length.TotalSeconds - 0.25D))
                ElseIf (_ListItemType And ListItemTypeEnum.Full) <> 0 Then
                    ' For full play, the on-air length runs up to the start of the extro.
                    Return .Extro.Start 'Using extro.start value for shortcut reasons only, it works, but might be better implemented via the ListItemTypeEnum.None'
                ElseIf (_ListItemType And ListItemTypeEnum.Hook) <> 0 Then
                    ' A hook of zero length falls back to the full-play values.
                    If .Hook.Length > TimeSpan.Zero Then
                        Return TimeSpan.FromSeconds(Math.Max(0, .Hook.Length.TotalSeconds - 0.25D)) 'CreateExtroHookOutcue/CreateExtrojkHookOutcue marginoverlap
                    Else
                        Return .Extro.Start 'If we're using Full - impact is same
                    End If
                Else
                    ' Reached for Pause, and for Separator or ExtendedHook when they are not
                    ' combined with Section, Full or Hook.
                    Return TimeSpan.Zero
                End If
            End With
        End Get
    End Property

    ''' <summary>
    ''' For media object instances this represents the Extro Length + optional extro text track length.
    ''' For pause operations this represents the required pause length.
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property ExtroLength As TimeSpan
        Get
            If _MediaItem Is Nothing Then Return TimeSpan.Zero
            With _MediaItem
                ' This returns the 0.25 s that ImpactLength trims, so ImpactLength plus
                ' ExtroLength gives the section length: 9.75 s + 0.25 s = 10 s.
                If (_ListItemType And ListItemTypeEnum.Section) <> 0 AndAlso SectionTiming IsNot Nothing Then
                    Return TimeSpan.FromSeconds(0.25D)
                ElseIf (ListItemType And ListItemTypeEnum.Full) <> 0 Then
                    ' For full play, ImpactLength plus this value gives Extro.Start +
                    ' Extro.Length.
                    Return .Extro.Length
                ElseIf (ListItemType And ListItemTypeEnum.Hook) <> 0 Then
                    If .Hook.Length > TimeSpan.Zero Then
                        Return TimeSpan.FromSeconds(0.25D) 'CreateExtroHookOutcue/CreateExtrojkHookOutcue marginoverlap
                    Else
                        Return .Extro.Length 'If we're using Full - impact is same
                    End If
                Else
                    Return TimeSpan.Zero
                End If
            End With
        End Get
    End Property

    'Section within a file's timing point - NOT the section's place on the media list.
    Private _SectionTiming As MediaTiming
    <DataMember(Order:=4)>
    Public Property SectionTiming As MediaTiming
        Get
            Return _SectionTiming
        End Get
        Set(value As MediaTiming)
            ' The setter always assigns while the field is Nothing. Otherwise it compares with
            ' MediaTiming.Equals.
            If _SectionTiming Is Nothing OrElse Not _SectionTiming.Equals(value) Then
                _SectionTiming = value
                NotifyPropertyChanged("SectionTiming")
                NotifyPropertyChanged("ImpactLength")
            End If
        End Set
    End Property

    ''' <summary>
    ''' List(Of T).Equals compares references. A new list with the same contents still replaces
    ''' the field and notifies, while edits inside the list raise nothing.
    ''' </summary>
    Private _VolumeChanges As List(Of SmoothStream6.VolumeChange)
    <DataMember(Order:=5)>
    Public Property VolumeChanges As List(Of SmoothStream6.VolumeChange)
        Get
            Return _VolumeChanges
        End Get
        Set(value As List(Of SmoothStream6.VolumeChange))
            If _VolumeChanges Is Nothing OrElse Not _VolumeChanges.Equals(value) Then
                _VolumeChanges = value
                NotifyPropertyChanged("VolumeChanges")
            End If
        End Set
    End Property

    Public Sub New()
    End Sub
    Public Sub New(itemType As ListItemTypeEnum, mediaItem As MediaItem)
        Me.New()
        ' Missing media forces the type to Pause, whatever was asked for, so IsValid holds.
        ' The field is set directly, so no MediaItem change is raised.
        If mediaItem Is Nothing Then itemType = ListItemTypeEnum.Pause Else _MediaItem = mediaItem
        Me.ListItemType = itemType
    End Sub
    Public Sub New(itemType As ListItemTypeEnum, mediaItem As MediaItem, logReference As Integer)
        Me.New(itemType, mediaItem)
        Me.LogReference = logReference
    End Sub
    Public Sub New(itemType As ListItemTypeEnum, mediaItem As MediaItem, sectionTiming As MediaTiming)
        Me.New(itemType, mediaItem)
        Me.SectionTiming = sectionTiming
    End Sub

    ''' <summary>
    ''' The match music name.
    ''' </summary>
    ''' <returns>The MediaItem Name instance.</returns>
    ''' <remarks>
    ''' Provides the name of the item hook/extro/pause. 
    ''' The ablities to set/modify just this property are missing at this point.
    ''' </remarks>
    Public Overrides Function ToString() As String
        ' The Pause test runs before the media test, so a Pause with media still shows as
        ' "(Pause)".
        If _ListItemType = 0 Then
            Return "(Pause)"
        Else
            If _MediaItem Is Nothing Then
                Return String.Format(My.Resources.MediaResources.MediaListMissingMediaItemText, _ListItemType.EnumName)
            Else
                ' Combined flags show as a comma-separated list, for example "Hook, Section".
                Return String.Format("({0}) '{1}' ({2})", _ListItemType.EnumName, _MediaItem.ToString, TrimmedTime(ImpactLength, TrimTimeParts.HoursMinsSecsHundredths))
            End If
        End If
    End Function

    ''' <summary>
    ''' Hook, Extro and TotalLength changes on the media can move the on-air length. Other media
    ''' properties are not bubbled.
    ''' </summary>
    Private Sub _MediaItem_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _MediaItem.PropertyChanged
        If e.PropertyName = "Hook" OrElse e.PropertyName = "Extro" Or e.PropertyName = "TotalLength" Then NotifyPropertyChanged("ImpactLength")
    End Sub

End Class
