Imports System.ComponentModel
Imports GaldeLio.Common6

Namespace News

    ''' <summary>
    ''' Represents a single news item within the edit history
    ''' </summary>
    <DebuggerDisplay("{ItemTitle}")>
    Public Class EditHistoryItem

        Implements INotifyPropertyChanged

        ''' <summary>
        ''' Setters raise this only when the stored value actually changes, and pass the property's
        ''' name as text.
        ''' </summary>
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Protected Friend lets subclasses and this assembly raise notifications for properties
        ''' that have no setter of their own.
        ''' </summary>
        Protected Friend Sub NotifyPropertyChanged(propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub

        ''' <summary>
        ''' The UTC timestamp for when the change occurred
        ''' </summary>
        Public Property TimestampUtc As Date?
            Get
                Return _TimestampUtc
            End Get
            Set(value As Date?)
                ' Two Nothing values count as equal, so no event is raised. Date equality compares
                ' ticks only, so a value differing only in Kind is not stored.
                If _TimestampUtc.Equals(value) Then Exit Property
                _TimestampUtc = value
                ' This literal must match the property name, or bound listeners will not see the
                ' change.
                NotifyPropertyChanged("TimestampUtc")
            End Set
        End Property
        Private _TimestampUtc As Date?

        ''' <summary>
        ''' The login name of the user who changed the news item
        ''' </summary>
        Public Property LoginName As String
            Get
                Return _LoginName
            End Get
            Set(value As String)
                ' While the field is Nothing, every assignment raises PropertyChanged, even
                ' assigning Nothing again. The comparison is case-sensitive.
                If _LoginName IsNot Nothing AndAlso _LoginName.Equals(value) Then Exit Property
                _LoginName = value
                NotifyPropertyChanged("LoginName")
            End Set
        End Property
        Private _LoginName As String

        ''' <summary>
        ''' Hostname of the device from which the change originated
        ''' </summary>
        Public Property LocationName As String
            Get
                Return _LocationName
            End Get
            Set(value As String)
                If _LocationName IsNot Nothing AndAlso _LocationName.Equals(value) Then Exit Property
                _LocationName = value
                NotifyPropertyChanged("LocationName")
            End Set
        End Property
        Private _LocationName As String

        ''' <summary>
        ''' User-supplied text to describe the change
        ''' </summary>
        Public Property Notes As String
            Get
                Return _Notes
            End Get
            Set(value As String)
                If _Notes IsNot Nothing AndAlso _Notes.Equals(value) Then Exit Property
                _Notes = value
                NotifyPropertyChanged("Notes")
            End Set
        End Property
        Private _Notes As String


        ''' <summary>
        ''' Gets if whether the item is a DANI, Media or Story item
        ''' </summary>
        Public Property ItemType As Enums.NewsItemTypeEnum
            Get
                Return _ItemType
            End Get
            Set(value As Enums.NewsItemTypeEnum)
                If _ItemType.Equals(value) Then Exit Property
                _ItemType = value
                NotifyPropertyChanged("ItemType")
            End Set
        End Property
        Private _ItemType As Enums.NewsItemTypeEnum

        ''' <summary>
        ''' The current title of the item
        ''' </summary>
        Public Property ItemTitle As String
            Get
                Return _ItemTitle
            End Get
            Set(value As String)
                If _ItemTitle IsNot Nothing AndAlso _ItemTitle.Equals(value) Then Exit Property
                _ItemTitle = value
                NotifyPropertyChanged("ItemTitle")
            End Set
        End Property
        Private _ItemTitle As String


    End Class


End Namespace
