' Two change-notifying view models for showing autoplayer items. APItemRectangle holds where one
' item is drawn (a day index, X, Y, Width, Height and a spillover flag) and points at an
' AutoPlayerItemViewModel. That view model wraps an AutoPlayerItem and a context, listens to the
' item's own PropertyChanged events and raises them again under its own property names, so
' bindings stay current. Title, SubTitle and DashboardTitle are stored and rebuilt when the item
' or its Title or Artist changes, while the time, tooltip and status values are worked out on each
' read.
Imports System.ComponentModel
Imports GaldeLio.MyriadPlayoutCore6.AutoPlayer

Namespace AutoPlayer

    ''' <summary>
    ''' Only stores placement values that are set from outside; nothing here computes them from the
    ''' item's times.
    ''' </summary>
    Public Class APItemRectangle
        Implements INotifyPropertyChanged


        Protected Friend Sub NotifyPropertyChanged(propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Private _ItemViewModel As AutoPlayerItemViewModel
        Public Property ItemViewModel As AutoPlayerItemViewModel
            Get
                Return _ItemViewModel
            End Get
            Set(ByVal value As AutoPlayerItemViewModel)
                ' When the field is still Nothing the value is always stored and notified, even if
                ' it is also Nothing; a non-null field compared with Nothing fails Equals, so
                ' clearing it also notifies.
                If _ItemViewModel Is Nothing OrElse Not _ItemViewModel.Equals(value) Then
                    _ItemViewModel = value
                    NotifyPropertyChanged("ItemViewModel")
                End If
            End Set
        End Property

        Private _IsSpillover As Boolean
        Public Property IsSpillover As Boolean
            Get
                Return _IsSpillover
            End Get
            Set(ByVal value As Boolean)
                If _IsSpillover.Equals(value) = False Then
                    _IsSpillover = value
                    NotifyPropertyChanged("IsSpillover")
                End If
            End Set
        End Property

        Private _DayOfWeek As Integer
        Public Property DayOfWeek As Integer
            Get
                Return _DayOfWeek
            End Get
            Set(ByVal value As Integer)
                If _DayOfWeek.Equals(value) = False Then
                    _DayOfWeek = value
                    NotifyPropertyChanged("DayOfWeek")
                End If
            End Set
        End Property


        Private _X As Double
        Public Property X As Double
            Get
                Return _X
            End Get
            Set(ByVal value As Double)
                ' Double.Equals treats NaN as equal to NaN, so setting NaN twice raises only one
                ' notification, unlike the = operator.
                If _X.Equals(value) = False Then
                    _X = value
                    NotifyPropertyChanged("X")
                End If
            End Set
        End Property

        Private _Y As Double
        Public Property Y As Double
            Get
                Return _Y
            End Get
            Set(ByVal value As Double)
                If _Y.Equals(value) = False Then
                    _Y = value
                    NotifyPropertyChanged("Y")
                End If
            End Set
        End Property

        Private _Width As Double
        Public Property Width As Double
            Get
                Return _Width
            End Get
            Set(ByVal value As Double)
                If _Width.Equals(value) = False Then
                    _Width = value
                    NotifyPropertyChanged("Width")
                End If
            End Set
        End Property

        Private _Height As Double
        Public Property Height As Double
            Get
                Return _Height
            End Get
            Set(ByVal value As Double)
                If _Height.Equals(value) = False Then
                    _Height = value
                    NotifyPropertyChanged("Height")
                End If
            End Set
        End Property
    End Class


    ''' <summary>
    ''' Wraps one AutoPlayerItem for binding and turns the item's property names into the names this
    ''' class exposes.
    ''' </summary>
    Public Class AutoPlayerItemViewModel
        Implements INotifyPropertyChanged


        Protected Friend Sub NotifyPropertyChanged(propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Private _context As AutoPlayerContext

        ''' <summary>
        ''' Item is set through its property, not the field, so the title values are filled in right
        ''' away and the event handler is attached.
        ''' </summary>
        Sub New(ByVal item As AutoPlayerItem, ByVal context As AutoPlayerContext)
            Me.Item = item
            _context = context
        End Sub

        ''' <summary>
        ''' Because the field is WithEvents, assigning a new item moves the PropertyChanged handler
        ''' from the old item to the new one.
        ''' </summary>
        Private WithEvents _item As AutoPlayerItem


        Public Property Item As AutoPlayerItem
            Get
                Return _item
            End Get
            Set(ByVal value As AutoPlayerItem)
                ' UpdateTitle runs after the Item notification, so title listeners are told about
                ' the new titles separately.
                If _item Is Nothing OrElse Not _item.Equals(value) Then
                    _item = value
                    NotifyPropertyChanged("Item")
                    UpdateTitle()
                End If
            End Set
        End Property


        Private _Title As String

        Public Property Title As String
            Get
                Return _Title
            End Get
            Private Set(ByVal value As String)
                ' DashboardTitle is raised here as well because it is built from Title;
                ' UpdateTitle then stores its new value, which notifies once more if it changed.
                If _Title Is Nothing OrElse Not _Title.Equals(value) Then
                    _Title = value
                    NotifyPropertyChanged("Title")
                    NotifyPropertyChanged("DashboardTitle")
                End If
            End Set
        End Property


        Private _SubTitle As String

        Public Property SubTitle As String
            Get
                Return _SubTitle
            End Get
            Private Set(ByVal value As String)
                If _SubTitle Is Nothing OrElse Not _SubTitle.Equals(value) Then
                    _SubTitle = value
                    NotifyPropertyChanged("SubTitle")
                    NotifyPropertyChanged("DashboardTitle")
                End If
            End Set
        End Property

        Private _DashboardTitle As String

        Public Property DashboardTitle As String
            Get
                Return _DashboardTitle
            End Get
            Private Set(ByVal value As String)
                If _DashboardTitle Is Nothing OrElse Not _DashboardTitle.Equals(value) Then
                    _DashboardTitle = value
                    NotifyPropertyChanged("DashboardTitle")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Needs a non-null Item; for example, 3600 seconds from midnight gives 01:00:00.
        ''' </summary>
        Public ReadOnly Property StartTime As TimeSpan
            Get
                Return TimeSpan.FromSeconds(Item.StartTime.SecondsFromMidnight)
            End Get
        End Property

        Public ReadOnly Property EndTime As TimeSpan
            Get
                ' For example, a start of 01:00:00 and a duration of 00:03:30 give 01:03:30;
                ' TimeSpan does not wrap, so an item running past midnight ends beyond 24:00:00.
                Return StartTime + Item.Duration
            End Get
        End Property

        Public ReadOnly Property Length As TimeSpan
            Get
                Return Item.Duration
            End Get
        End Property

        Public ReadOnly Property HasTimeClash As Boolean
            Get
                Return Item.HasTimeClash
            End Get
        End Property


        ''' <summary>
        ''' Has no field of its own: it reads and writes the item, and the change comes back through
        ''' the "IsSelected" case of the item handler.
        ''' </summary>
        Public Property IsSelected As Boolean
            Get
                Return _item.IsSelected
            End Get
            Set(ByVal value As Boolean)
                _item.IsSelected = value
            End Set
        End Property

        ''' <summary>
        ''' Built on every read from the context and the item; this class never raises a
        ''' notification for it.
        ''' </summary>
        Public ReadOnly Property Tooltip As String
            Get
                Return modAutoPlayer6UI.GetAutoPlayerItemToolTip(_context, Item)
            End Get
        End Property

        Public ReadOnly Property PlayedStatus As String
            Get
                ' A playing item shows the paused text while the engine is paused and the
                ' now-playing text otherwise; any other state shows its enum name.
                If Item.PlayedStatus = AutoPlayerItem.ItemPlayStateEnum.Playing Then
                    If _context.AutoPlayerEngine.State = AutoPlayerEngine.PlayerStateEnum.Paused Then
                        Return Global.GaldeLio.MyriadPlayoutCore6.UI.My.Resources.PlayoutStringResources.PausedUpperText
                    Else
                        Return Global.GaldeLio.MyriadPlayoutCore6.UI.My.Resources.GeneralResources.NowPlayingUpperText
                    End If
                Else
                    Return Item.PlayedStatus.ToString
                End If
            End Get
        End Property

        ''' <summary>
        ''' With no item, all three titles are cleared. Otherwise, a track titled "Song" by "Band"
        ''' gets a DashboardTitle of "Song", the localized by-text, then "Band". Any other item
        ''' type, or a blank artist, leaves DashboardTitle equal to Title.
        ''' </summary>
        Private Sub UpdateTitle()
            If Item Is Nothing Then
                Title = Nothing
                SubTitle = Nothing
                DashboardTitle = Nothing
            Else
                Title = Item.Title
                SubTitle = Item.Artist

                Dim ddt As String = Title

                If Item.Type = AutoPlayerItem.ItemTypeEnum.Track AndAlso Not String.IsNullOrWhiteSpace(Item.Artist) Then
                    ddt = ddt & " " & Global.GaldeLio.MyriadPlayoutCore6.UI.My.Resources.GeneralResources.ByText & " " & Item.Artist
                End If
                DashboardTitle = ddt
            End If
        End Sub

        ''' <summary>
        ''' Property names not listed below are ignored. StartTime and Duration also raise EndTime,
        ''' because EndTime is derived from both.
        ''' </summary>
        Private Sub _item_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _item.PropertyChanged
            Select Case e.PropertyName
                Case "Title", "Artist"
                    Call UpdateTitle()
                Case "StartTime"
                    NotifyPropertyChanged("StartTime")
                    NotifyPropertyChanged("EndTime")
                Case "Duration"
                    NotifyPropertyChanged("Length")
                    NotifyPropertyChanged("EndTime")
                Case "HasTimeClash"
                    NotifyPropertyChanged("HasTimeClash")
                Case "IsSelected"
                    NotifyPropertyChanged("IsSelected")
                Case "PlayedStatus"
                    NotifyPropertyChanged("PlayedStatus")
            End Select
        End Sub

    End Class
End Namespace
