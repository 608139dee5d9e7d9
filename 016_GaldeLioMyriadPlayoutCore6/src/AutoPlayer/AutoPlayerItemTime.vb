Imports System.ComponentModel

Namespace AutoPlayer

  ''' <summary>
  ''' Start time held as an offset from the start of the week. Day 0 is Sunday.
  ''' </summary>
  Public Class AutoPlayerItemTime
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Fired whenever property changes that impacts timebar
    ''' </summary>
    Public Event PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Protected Friend Sub NotifyPropertyChanged(propName As String)
      RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
    End Sub

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Negative input becomes 0. Input of 604800 or above becomes 604740, which is day 6 at 23:59:00. The
    ''' other setters do not clamp.
    ''' </summary>
    Public Sub New(SecondInWeek As Integer)
      If SecondInWeek < 0 Then
        SecondInWeek = 0
      ElseIf SecondInWeek >= 7 * 24 * 60 * 60 Then
        SecondInWeek = 7 * 24 * 60 * 60 - 60
      End If
      ' Runs before any item listens, so this change reaches no handler.
      Me.StartTime = TimeSpan.FromSeconds(SecondInWeek)
    End Sub

    Private _IndexInGroup As Int32
    Public Property IndexInGroup As Int32
      Set(ByVal value As Int32)
        If Not value.Equals(Me._IndexInGroup) Then
          Me._IndexInGroup = value
          NotifyPropertyChanged("IndexInGroup")
        End If
      End Set
      Get
        Return Me._IndexInGroup
      End Get
    End Property

    Public Enum ItemStartType
      ''' <summary>
      ''' The item is pinned in the listing to a source entity (program or item) that precedes it
      ''' </summary>
      PinToPrevious = 1
      ''' <summary>
      ''' The item is at it's specific time and it is not derived from a preceding entity
      ''' </summary>
      Fixed = 2
    End Enum

    ''' <summary>
    ''' A new time is pinned to the previous entry until it is set to Fixed.
    ''' </summary>
    Private _StartType As ItemStartType = ItemStartType.PinToPrevious
    Public Property Type As ItemStartType
      Set(ByVal value As ItemStartType)
        If Not value = Me._StartType Then
          Me._StartType = value
          NotifyPropertyChanged("Type")
        End If
      End Set
      Get
        Return Me._StartType
      End Get
    End Property

    Private _StartTime As TimeSpan
    ''' <summary>
    ''' The private setter limits changes to the constructors, Clone and the SecondInHour,
    ''' HourInWeek and SecondInWeek setters.
    ''' </summary>
    Public Property StartTime As TimeSpan
      Private Set(ByVal value As TimeSpan)
        If Not Me._StartTime.Equals(value) Then
          Me._StartTime = value
          NotifyPropertyChanged("StartTime")
        End If
      End Set
      Get
        Return Me._StartTime
      End Get
    End Property


    Public Function Clone() As AutoPlayerItemTime
      Return New AutoPlayerItemTime With {.IndexInGroup = Me._IndexInGroup, .Type = Me._StartType, .StartTime = Me.StartTime}
    End Function

    ''' <summary>
    ''' Returns a new object and leaves this one unchanged. The result goes through the
    ''' constructor's clamp and has default Type and IndexInGroup. For example, 604740 plus 120
    ''' gives 604740, not Sunday.
    ''' </summary>
    Public Function AddSeconds(ByRef seconds As Integer) As AutoPlayerItemTime
      Return New AutoPlayerItemTime(Me.StartTime.TotalSeconds + seconds)
    End Function

    Public Property SecondInHour As Double
      Set(ByVal value As Double)
        ' Keeps the day and hour and replaces minutes and seconds. A value past 3599 carries into
        ' the next hour: 4000 at Monday 10:xx gives Monday 11:06:40.
        Me.StartTime = New TimeSpan(Me.StartTime.Days, Me.StartTime.Hours, 0, value)
      End Set
      Get
        Return Me.StartTime.Minutes * 60 + Me.StartTime.Seconds
      End Get
    End Property

    ''' <summary>
    ''' Calculated second from midnight during the day this item occurs
    ''' </summary>
    Public ReadOnly Property SecondsFromMidnight As Int32
      Get
        Dim d As TimeSpan = Me.StartTime
        ' Removes whole days. For example, 100000 seconds gives 13600, which is 03:46:40.
        d = d.Subtract(TimeSpan.FromDays(Int(Me.StartTime.Days)))
        Return Int(d.TotalSeconds)
      End Get
    End Property

    ''' <summary>
    ''' DayOfWeek derived as number (0 = Sunday)
    ''' </summary>
    Public ReadOnly Property DayOfWeek As Integer
      Get
        Return Me.StartTime.Days
      End Get
    End Property
    ''' <summary>
    ''' Maps day of week number (0 = Sunday) to Name
    ''' </summary>
    Public ReadOnly Property DayOfWeekString As String
      Get
        Return DayOfWeekName(StartTime.Days)
      End Get
    End Property

    Public Property HourInWeek As Integer
      Set(ByVal value As Integer)
        ' Replaces the whole start time, so minutes and seconds become zero. For example, 50 gives
        ' Monday 02:00:00.
        Me.StartTime = TimeSpan.FromHours(value)
      End Set
      Get
        Return Me.StartTime.Days * 24 + Me.StartTime.Hours
      End Get
    End Property

    ''' <summary>
    ''' Calculated second from midnight of the day assigned
    ''' </summary>
    ''' <value>If setting, then you must provide the day number in value, before this</value>
    Public Property SecondInWeek As Int32
      Set(ByVal value As Int32)
        ' Takes the full second in the week, not the second in the day.
        Me.StartTime = TimeSpan.FromSeconds(value)
      End Set
      Get
        Return Me.StartTime.TotalSeconds
      End Get
    End Property

    ''' <summary>
    ''' Calculated hour from midnight of the day (0-23) of this item
    ''' </summary>
    Public ReadOnly Property HourInDay As Integer
      Get
        Return Me.StartTime.Hours
      End Get
    End Property

    ''' <summary>
    ''' Accepts a variety of formats to output a string in "hh:mm:ss"
    ''' </summary>
    Public Overloads Function ToString(Optional ByRef Format As String = "") As String
      ' Hours wrap within the day. For example, 90061 seconds gives 01:01:01.
      Dim hrs As String = CInt(Int(Me.SecondInWeek / 3600) Mod 24).ToString("D2")
      Dim mins As String = CInt(Int((Me.SecondInWeek Mod 3600) / 60)).ToString("D2")
      Dim secs As String = (Int(Me.SecondInWeek Mod 3600 Mod 60)).ToString("D2")
      ' Any format not listed, including the empty default, gives HH:MM:SS.
      If StrComp(Format, "HH:MM:SS") = 0 Then
        Return String.Format("{0}:{1}:{2}", hrs, mins, secs)
      ElseIf StrComp(Format, "HH:MM") = 0 Then
        Return String.Format("{0}:{1}", hrs, mins)
      ElseIf StrComp(Format, "MM:SS") = 0 Then
        Return String.Format("{0}:{1}", mins, secs)
      ElseIf StrComp(Format, "DDD HH:MM") = 0 Then
        Return Me.DayOfWeekString & " " & String.Format("{0}:{1}", hrs, mins)
      ElseIf StrComp(Format, "DDD HH:MM:SS") = 0 Then
        Return Me.DayOfWeekString & " " & String.Format("{0}:{1}:{2}", hrs, mins, secs)
      Else
        Return String.Format("{0}:{1}:{2}", hrs, mins, secs)
      End If
    End Function

    <System.Diagnostics.DebuggerDisplay("{DayOfWeek} {StartTime}")>
    Public Class ItemTimeDescriptor
      Protected Friend StartTime As TimeSpan
      Protected Friend StartType As ItemStartType
      Protected Friend NewIndex As Double

      Public Sub New(start As TimeSpan, enStartType As ItemStartType, newIndex As Double)
        Me.StartTime = start
        Me.StartType = enStartType
        Me.NewIndex = newIndex
      End Sub
    End Class
  End Class

End Namespace
