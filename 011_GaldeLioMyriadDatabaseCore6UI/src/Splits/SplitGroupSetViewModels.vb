' View models for editing split groups in a bound UI. A range view model holds a SplitGroupRange,
' start and end group ids and a collection of group sets. Each group set carries a shared title, a
' sweeper flag, time-stretch settings and one media assignment per station, and each assignment is
' filled from a MediaItem through SetFromMediaItem. Setters compare with Equals and raise
' PropertyChanged only on a change, except that a reference-typed setter always assigns and raises
' while its backing field is still Nothing. The reset command returns a set to its defaults by
' passing Nothing to every assignment.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports GaldeLio.MyriadCore6.Splits
Imports GaldeLio.MyriadMediaEngineCore6
Imports Prism.Commands

Namespace Splits

    Public Class SplitGroupRangeViewModel
        Implements INotifyPropertyChanged

        Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

        Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub

#Region "UI Properties"

        Private _RangeInformation As SplitGroupRange
        Public Property RangeInformation As SplitGroupRange
            Get
                Return _RangeInformation
            End Get
            Set(value As SplitGroupRange)
                ' While the field is Nothing this branch always runs, even for a Nothing value, so
                ' the first assignment always notifies; after that, SplitGroupRange.Equals decides
                ' whether a new value counts as a change.
                If _RangeInformation Is Nothing OrElse Not _RangeInformation.Equals(value) Then
                    _RangeInformation = value
                    NotifyPropertyChanged("RangeInformation")
                End If
            End Set
        End Property

        Private _StartGroupId As Integer
        Public Property StartGroupId As Integer
            Get
                Return _StartGroupId
            End Get
            Set(value As Integer)
                If Not _StartGroupId.Equals(value) Then
                    _StartGroupId = value
                    NotifyPropertyChanged("StartGroupId")
                End If
            End Set
        End Property

        Private _EndGroupId As Integer
        Public Property EndGroupId As Integer
            Get
                Return _EndGroupId
            End Get
            Set(value As Integer)
                If Not _EndGroupId.Equals(value) Then
                    _EndGroupId = value
                    NotifyPropertyChanged("EndGroupId")
                End If
            End Set
        End Property

        Private _Groups As ObservableCollection(Of SplitGroupSet)
        Public Property Groups As ObservableCollection(Of SplitGroupSet)
            Get
                Return _Groups
            End Get
            Set(value As ObservableCollection(Of SplitGroupSet))
                ' ObservableCollection does not override Equals, so this is a reference
                ' comparison: assigning a different collection with identical items still
                ' notifies, while adding or removing items in the current collection raises only
                ' the collection's own CollectionChanged, not a Groups change.
                If _Groups Is Nothing OrElse Not _Groups.Equals(value) Then
                    _Groups = value
                    NotifyPropertyChanged("Groups")
                End If
            End Set
        End Property

#End Region

    End Class

    Public Class SplitGroupSet
        Implements INotifyPropertyChanged

        Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

        Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub

#Region "UI Properties"

        Private _GroupId As Integer
        Public Property GroupId As Integer
            Get
                Return _GroupId
            End Get
            Set(value As Integer)
                If Not _GroupId.Equals(value) Then
                    _GroupId = value
                    NotifyPropertyChanged("GroupId")
                End If
            End Set
        End Property

        Private _SharedGroupRange As SplitGroupRange
        Public Property SharedGroupRange As SplitGroupRange
            Get
                Return _SharedGroupRange
            End Get
            Set(value As SplitGroupRange)
                If _SharedGroupRange Is Nothing OrElse Not _SharedGroupRange.Equals(value) Then
                    _SharedGroupRange = value
                    NotifyPropertyChanged("SharedGroupRange")
                End If
            End Set
        End Property

        Private _SharedGroupTitle As String
        Public Property SharedGroupTitle As String
            Get
                Return _SharedGroupTitle
            End Get
            Set(value As String)
                If _SharedGroupTitle Is Nothing OrElse Not _SharedGroupTitle.Equals(value) Then
                    _SharedGroupTitle = value
                    NotifyPropertyChanged("SharedGroupTitle")
                End If
            End Set
        End Property

        Private _SharedIsSweeper As Boolean
        Public Property SharedIsSweeper As Boolean
            Get
                Return _SharedIsSweeper
            End Get
            Set(value As Boolean)
                If Not _SharedIsSweeper.Equals(value) Then
                    _SharedIsSweeper = value
                    NotifyPropertyChanged("SharedIsSweeper")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Created eagerly, and the getter rebuilds it if it has been set to Nothing, so ResetGroup
        ''' can write through TimeStretch without a null check.
        ''' </summary>
        Private _TimeStretch As New SplitGroupSetTimeStretchSettings()
        Public Property TimeStretch As SplitGroupSetTimeStretchSettings
            Get
                If _TimeStretch Is Nothing Then _TimeStretch = New SplitGroupSetTimeStretchSettings()
                Return _TimeStretch
            End Get
            Set(value As SplitGroupSetTimeStretchSettings)
                ' SplitGroupSetTimeStretchSettings does not override Equals, so only assigning a
                ' different instance notifies; edits to the current instance raise that instance's
                ' own PropertyChanged events instead.
                If _TimeStretch Is Nothing OrElse Not _TimeStretch.Equals(value) Then
                    _TimeStretch = value
                    NotifyPropertyChanged("TimeStretch")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Holds one entry per station; ResetGroup iterates it directly, so it must be assigned
        ''' before the reset command runs.
        ''' </summary>
        Private _PerStationMediaAssignment As ObservableCollection(Of SplitGroupSetMediaAssignment)
        Public Property PerStationMediaAssignment As ObservableCollection(Of SplitGroupSetMediaAssignment)
            Get
                Return _PerStationMediaAssignment
            End Get
            Set(value As ObservableCollection(Of SplitGroupSetMediaAssignment))
                If _PerStationMediaAssignment Is Nothing OrElse Not _PerStationMediaAssignment.Equals(value) Then
                    _PerStationMediaAssignment = value
                    NotifyPropertyChanged("PerStationMediaAssignment")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The command is built in a field initializer that binds to this instance's methods, and
        ''' because CanResetGroup returns True unconditionally, the command is always enabled.
        ''' </summary>
        Private _ResetGroupCommand As New DelegateCommand(AddressOf ResetGroup, AddressOf CanResetGroup)
        Public ReadOnly Property ResetGroupCommand As DelegateCommand
            Get
                Return _ResetGroupCommand
            End Get
        End Property

        Private Function CanResetGroup() As Boolean
            Return True
        End Function

        ''' <summary>
        ''' Each step goes through a property setter, so bound views refresh only for the values
        ''' that actually change. The 10 second duration matches the default in
        ''' SplitGroupSetTimeStretchSettings, leaving a reset set equal to a newly created one.
        ''' </summary>
        Private Sub ResetGroup()
            SharedGroupTitle = ""
            TimeStretch.UseTimeStretchDuration = False
            TimeStretch.TimeStretchDuration = TimeSpan.FromSeconds(10)
            For i As Integer = 0 To _PerStationMediaAssignment.Count - 1
                ' Passing Nothing blanks the entry: its MediaId becomes 0, which HasAssignments
                ' then reads as unassigned.
                _PerStationMediaAssignment.Item(i).SetFromMediaItem(Nothing)
            Next
        End Sub

#End Region

        ''' <summary>
        ''' Get a value indicating that at least one media item is assigned to this set.
        ''' </summary>
        Public Function HasAssignments() As Boolean

            ' A set whose collection was never assigned reports no assignments instead of
            ' throwing; an empty collection also gives False, because Any finds no match.
            If _PerStationMediaAssignment Is Nothing Then Return False
            ' An entry counts as assigned only when its MediaId is positive. Cleared entries hold
            ' 0, so a set that has just been reset returns False.
            Return _PerStationMediaAssignment.Any(Function(s) s.MediaId > 0)

        End Function

    End Class

    Public Class SplitGroupSetTimeStretchSettings
        Implements INotifyPropertyChanged

        Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

        Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub

#Region "UI Properties"

        Private _UseTimeStretchDuration As Boolean
        Public Property UseTimeStretchDuration As Boolean
            Get
                Return _UseTimeStretchDuration
            End Get
            Set(value As Boolean)
                If Not _UseTimeStretchDuration.Equals(value) Then
                    _UseTimeStretchDuration = value
                    NotifyPropertyChanged("UseTimeStretchDuration")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Starts at 10 seconds, which is the same value ResetGroup restores.
        ''' </summary>
        Private _TimeStretchDuration As TimeSpan = TimeSpan.FromSeconds(10)
        Public Property TimeStretchDuration As TimeSpan
            Get
                Return _TimeStretchDuration
            End Get
            Set(value As TimeSpan)
                If Not _TimeStretchDuration.Equals(value) Then
                    _TimeStretchDuration = value
                    NotifyPropertyChanged("TimeStretchDuration")
                End If
            End Set
        End Property

#End Region

    End Class

    Public Class SplitGroupSetMediaAssignment
        Implements INotifyPropertyChanged

        Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

        Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub

#Region "UI Properties"

        Private _MediaId As Integer
        Public Property MediaId As Integer
            Get
                Return _MediaId
            End Get
            Set(value As Integer)
                If Not _MediaId.Equals(value) Then
                    _MediaId = value
                    NotifyPropertyChanged("MediaId")
                End If
            End Set
        End Property

        Private _MediaCaption As String
        Public Property MediaCaption As String
            Get
                Return _MediaCaption
            End Get
            Set(value As String)
                ' Setting an empty string over Nothing still notifies, because the Nothing check
                ' runs before Equals; once the field holds a string, setting the same text again
                ' stays silent.
                If _MediaCaption Is Nothing OrElse Not _MediaCaption.Equals(value) Then
                    _MediaCaption = value
                    NotifyPropertyChanged("MediaCaption")
                End If
            End Set
        End Property

        Private _Duration As TimeSpan
        Public Property Duration As TimeSpan
            Get
                Return _Duration
            End Get
            Set(value As TimeSpan)
                If Not _Duration.Equals(value) Then
                    _Duration = value
                    NotifyPropertyChanged("Duration")
                End If
            End Set
        End Property

        Private _DurationString As String
        Public Property DurationString As String
            Get
                Return _DurationString
            End Get
            Set(value As String)
                If _DurationString Is Nothing OrElse Not _DurationString.Equals(value) Then
                    _DurationString = value
                    NotifyPropertyChanged("DurationString")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Every value goes through its property setter, so only the fields that differ raise
        ''' PropertyChanged. Passing Nothing resets the entry to id 0, an empty caption, a zero
        ''' duration and an empty string.
        ''' </summary>
        Public Sub SetFromMediaItem(mediaItem As MediaItem)
            If mediaItem Is Nothing Then
                MediaId = 0
                MediaCaption = ""
                Duration = TimeSpan.Zero
                DurationString = ""
            Else
                MediaId = mediaItem.MediaId
                MediaCaption = mediaItem.SimpleTitle(True)
                ' The duration runs from the start of the media length to the start of the extro.
                ' For example, an extro starting at 200.5 s and a media start of 0.5 s give 200 s.
                Duration = mediaItem.Extro.Start - mediaItem.MediaLength.Start
                ' A zero or negative span, such as an extro that starts at or before the media
                ' start, leaves the text empty instead of showing a time.
                If Duration > TimeSpan.Zero Then
                    ' The duration is passed through RoundUpToSecond, then formatted by
                    ' TrimmedTime with minute and second parts and wrapped in parentheses.
                    DurationString = $"({TrimmedTime(RoundUpToSecond(Duration), TrimTimeParts.MinsSecs)})"
                Else
                    DurationString = ""
                End If
            End If
        End Sub

#End Region

    End Class

End Namespace
