' Describes one story entry inside a bulletin: its item type, story reference code, position,
' timing against the audio, lock flag and amendment JSON. Every setter writes the field and raises
' PropertyChanged only when the new value differs, so bound views refresh once per real change.
' Item holds the loaded news item in memory but is skipped by Json.NET, so serialized entries
' carry only Reference to identify their story.
Imports Newtonsoft.Json

Namespace News.Bulletins
    ''' <summary>
    ''' Defines a story reference to be included in a bulletin
    ''' </summary>
    Public Class BulletinItem
        Implements System.ComponentModel.INotifyPropertyChanged

        Public Event PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Shared by all setters below; Protected Friend lets other types in the assembly raise a
        ''' notice for a property by name.
        ''' </summary>
        Protected Friend Sub NotifyPropertyChanged(propName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
        End Sub

        ''' <summary>
        ''' The item type
        ''' </summary>
        Private _ItemType As Enums.NewsItemTypeEnum
        ''' <summary>
        ''' Each value-type setter uses Equals on the old value, so assigning the current value
        ''' raises no event.
        ''' </summary>
        Public Property ItemType As Enums.NewsItemTypeEnum
            Get
                Return _ItemType
            End Get
            Set(value As Enums.NewsItemTypeEnum)
                If Not _ItemType.Equals(value) Then
                    _ItemType = value
                    NotifyPropertyChanged("ItemType")
                End If
            End Set
        End Property


        ''' <summary>
        ''' The reference code of the story
        ''' </summary>
        Private _Reference As Integer
        ''' <summary>
        ''' This is the code that identifies the story once the entry has been through JSON, since
        ''' Item is not serialized.
        ''' </summary>
        Public Property Reference As Integer
            Get
                Return _Reference
            End Get
            Set(value As Integer)
                If Not _Reference.Equals(value) Then
                    _Reference = value
                    NotifyPropertyChanged("Reference")
                End If
            End Set
        End Property


        Private _Item As NewsItemBase
        ''' <summary>
        ''' Because of JsonIgnore, Item is neither written nor read by Json.NET, so after
        ''' deserialization it stays Nothing until something assigns it.
        ''' </summary>
        <JsonIgnore>
        Public Property Item As NewsItemBase
            Get
                Return _Item
            End Get
            Set(value As NewsItemBase)
                ' While the current item is Nothing, any assignment raises a notice, even
                ' assigning Nothing again. Otherwise the comparison goes through
                ' NewsItemBase.Equals.
                If (_Item Is Nothing) OrElse (Not _Item.Equals(value)) Then
                    _Item = value
                    NotifyPropertyChanged("Item")
                End If
            End Set
        End Property


        ''' <summary>
        ''' The position of the item in the reference bulletin
        ''' </summary>
        Private _Position As Integer
        ''' <summary>
        ''' Applies in the same way to Position, ReferenceTime, AudioDuration and IsLocked below:
        ''' setting the same value again leaves listeners unnotified.
        ''' </summary>
        Public Property Position As Integer
            Get
                Return _Position
            End Get
            Set(value As Integer)
                If Not _Position.Equals(value) Then
                    _Position = value
                    NotifyPropertyChanged("Position")
                End If
            End Set
        End Property


        ''' <summary>
        ''' 0.0 - 1.0 reference time against the reference audio content
        ''' </summary>
        Private _ReferenceTime As Single
        Public Property ReferenceTime As Single
            Get
                Return _ReferenceTime
            End Get
            Set(value As Single)
                If Not _ReferenceTime.Equals(value) Then
                    _ReferenceTime = value
                    NotifyPropertyChanged("ReferenceTime")
                End If
            End Set
        End Property


        ''' <summary>
        ''' The audio duration of the associated content in seconds
        ''' </summary>
        Private _AudioDuration As Single ' Seconds
        Public Property AudioDuration As Single
            Get
                Return _AudioDuration
            End Get
            Set(value As Single)
                If Not _AudioDuration.Equals(value) Then
                    _AudioDuration = value
                    NotifyPropertyChanged("AudioDuration")
                End If
            End Set
        End Property

        Private _IsLocked As Boolean
        Public Property IsLocked As Boolean
            Get
                Return Me._IsLocked
            End Get
            Set(value As Boolean)
                If Not _IsLocked.Equals(value) Then
                    _IsLocked = value
                    NotifyPropertyChanged("IsLocked")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Bulletin JSON content to indicate that an existing bulletin has been changed/amended
        ''' </summary>
        Private _BulletinAmends As String
        Public Property BulletinAmends As String
            Get
                Return _BulletinAmends
            End Get
            Set(value As String)
                ' The same pattern as Item: a Nothing field always takes the assignment and raises
                ' a notice, and otherwise String.Equals decides, so only a different text counts
                ' as a change.
                If (_BulletinAmends Is Nothing) OrElse (Not _BulletinAmends.Equals(value)) Then
                    _BulletinAmends = value
                    NotifyPropertyChanged("BulletinAmends")
                End If
            End Set
        End Property

    End Class

End Namespace
