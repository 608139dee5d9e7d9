' Holds the choices made when a new clock is created, exposed through INotifyPropertyChanged so a
' bound form refreshes when they change. ClockType is the one stored choice of clock kind.
' IsGoalBased, IsStructuredEmpty and IsStructured are Boolean views over it for option-button
' style binding. Each of their setters acts only on True, so choosing one makes the other two read
' False. The link-interval and advert-break counts are plain auto-properties that raise no change
' events, while their on/off switches do.
Imports System.ComponentModel
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Rules

Namespace Schedule
    Public Class NewClockSettings
        Implements INotifyPropertyChanged
        ' The following lines create an event signature to allow a PropertyChanged to be raised that
        'will also implement the INotifyPropertyChanged interface for the form to be notified when
        'the event is raised.
        Event PropertyChanged As PropertyChangedEventHandler _
        Implements INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Every setter in the class raises its notification through this method. The name passed
        ''' must match the property's name exactly, or a bound control won't pick up the change.
        ''' </summary>
        Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub

        ''' <summary>
        ''' The default is AdvancedPopulated, so a new instance starts with IsStructured True and
        ''' the other two flags False.
        ''' </summary>
        Private _ClockType As NewClockTypeEnum = NewClockTypeEnum.AdvancedPopulated
        Public Property ClockType() As NewClockTypeEnum
            Get
                Return _ClockType
            End Get
            Set(ByVal value As NewClockTypeEnum)
                ' Skipping equal values avoids redundant events, and the loops that two-way
                ' binding can create when a control writes back the value it was just sent.
                If Not _ClockType.Equals(value) Then
                    _ClockType = value
                    NotifyPropertyChanged("ClockType")
                    ' The three derived flags must be announced here because their setters never
                    ' raise events themselves. Without these calls, option buttons bound to them
                    ' would keep showing the old choice.
                    NotifyPropertyChanged(NameOf(IsGoalBased))
                    NotifyPropertyChanged(NameOf(IsStructuredEmpty))
                    NotifyPropertyChanged(NameOf(IsStructured))
                End If
            End Set
        End Property

        ' The add new clock dialog's three choices of ClockType: a goal-based (simple) clock, or a
        ' structured (advanced) one that starts empty or with the default lines.
        <Newtonsoft.Json.JsonIgnore>
        Public Property IsGoalBased As Boolean
            Get
                Return ClockType = NewClockTypeEnum.Simple
            End Get
            Set(value As Boolean)
                ' A False write is ignored. When an option group clears the old button, that write
                ' can't reset ClockType. For example, with IsStructured selected, IsGoalBased =
                ' True sets Simple, and IsStructured then reads False.
                If value Then ClockType = NewClockTypeEnum.Simple
            End Set
        End Property

        <Newtonsoft.Json.JsonIgnore>
        Public Property IsStructuredEmpty As Boolean
            Get
                Return ClockType = NewClockTypeEnum.AdvancedEmpty
            End Get
            Set(value As Boolean)
                If value Then ClockType = NewClockTypeEnum.AdvancedEmpty
            End Set
        End Property

        <Newtonsoft.Json.JsonIgnore>
        Public Property IsStructured As Boolean
            Get
                Return ClockType = NewClockTypeEnum.AdvancedPopulated
            End Get
            Set(value As Boolean)
                If value Then ClockType = NewClockTypeEnum.AdvancedPopulated
            End Set
        End Property

        ''' <summary>
        ''' An auto-property, so changing it in code raises no PropertyChanged and a bound control
        ''' won't update.
        ''' </summary>
        Public Property AutoAddLinkInterval As Integer = 2

        Private _UseAutoAddLinkInterval As Boolean = True
        Public Property UseAutoAddLinkInterval() As Boolean
            Get
                Return _UseAutoAddLinkInterval
            End Get
            Set(ByVal value As Boolean)
                If Not _UseAutoAddLinkInterval.Equals(value) Then
                    _UseAutoAddLinkInterval = value
                    NotifyPropertyChanged("UseAutoAddLinkInterval")

                End If
            End Set
        End Property

        ''' <summary>
        ''' Like AutoAddLinkInterval, this count has no change notification; only its on/off switch
        ''' UseAutoAddAdvertBreaks has one.
        ''' </summary>
        Public Property NumberAdvertBreaks As Integer = 4

        Private _UseAutoAddAdvertBreaks As Boolean = True
        Public Property UseAutoAddAdvertBreaks() As Boolean
            Get
                Return _UseAutoAddAdvertBreaks
            End Get
            Set(ByVal value As Boolean)
                If Not _UseAutoAddAdvertBreaks.Equals(value) Then
                    _UseAutoAddAdvertBreaks = value
                    NotifyPropertyChanged("UseAutoAddAdvertBreaks")

                End If
            End Set
        End Property

        Private _AddLinksAroundAdvertBreaks As Boolean = True
        Public Property AddLinksAroundAdvertBreaks() As Boolean
            Get
                Return _AddLinksAroundAdvertBreaks
            End Get
            Set(ByVal value As Boolean)
                If Not _AddLinksAroundAdvertBreaks.Equals(value) Then
                    _AddLinksAroundAdvertBreaks = value
                    NotifyPropertyChanged("AddLinksAroundAdvertBreaks")

                End If
            End Set
        End Property


    End Class

End Namespace
