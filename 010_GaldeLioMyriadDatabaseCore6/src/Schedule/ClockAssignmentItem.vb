' Represents one hour of a schedule set mapped to a clock, as a bindable object whose setters
' raise PropertyChanged only when a value changes. The ClockInfo setter keeps ClockReference in
' step, and WeekNumber and IsInWeek both derive from HourDateTimeUtc through GetWeekNumber.
Imports System.ComponentModel

Namespace Schedule
Public Class ClockAssignmentItem : Implements INotifyPropertyChanged

#Region "INotifyPropertyChanged implementation"

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged


    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))

    End Sub

#End Region

    Public Property SetReference As Integer
        Get
            Return _SetReference
        End Get
        Set(value As Integer)
            If Not _SetReference.Equals(value) Then
                _SetReference = value
                NotifyPropertyChanged("SetReference")
            End If
        End Set
    End Property

    Public Property HourDateTimeUtc As Date
        Get
            Return _HourDateTimeUtc
        End Get
        Set(value As Date)
            If Not _HourDateTimeUtc.Equals(value) Then
                _HourDateTimeUtc = value
                NotifyPropertyChanged("HourDateTimeUtc")
                ' WeekNumber has no setter and is computed from this date, so bound clients must
                ' be told it changed here too.
                NotifyPropertyChanged("WeekNumber")
            End If
        End Set
    End Property

    Public Property ClockReference As Integer
        Get
            Return _ClockReference
        End Get
        Set(value As Integer)
            If Not _ClockReference.Equals(value) Then
                _ClockReference = value
                NotifyPropertyChanged("ClockReference")
            End If
        End Set
    End Property

    Public Property ClockInfo As ClockInfo
        Get
            Return _ClockInfo
        End Get
        Set(value As ClockInfo)
            ' With no ClockInfo held yet the assignment always proceeds, so setting Nothing over
            ' Nothing still raises ClockInfo.
            If _ClockInfo Is Nothing OrElse Not _ClockInfo.Equals(value) Then
                _ClockInfo = value
                ' The reference is copied through its property, so a differing value raises
                ' ClockReference before ClockInfo is raised; clearing the clock resets the
                ' reference to 0.
                If _ClockInfo IsNot Nothing Then
                    ClockReference = _ClockInfo.ClockReference
                Else
                    ClockReference = 0
                End If
                NotifyPropertyChanged("ClockInfo")
            End If
        End Set
    End Property
    Public Sub New()
        'Empty for de-serialisation
    End Sub

    Public Sub New(setReference As Integer, hourDateTimeUtc As Date, assignment As ClockInfo)
        Me.SetReference = setReference
        Me.HourDateTimeUtc = hourDateTimeUtc
        ' Assigning ClockInfo last also fills ClockReference, so no separate reference argument is
        ' needed.
        ClockInfo = assignment
    End Sub

    Public Overrides Function ToString() As String
        If ClockInfo Is Nothing Then
            ' Without a clock only the stored reference number is known, so it is shown with the
            ' hour through the localised resource format.
            Return String.Format(My.Resources.DatabaseResources.ValueNoAssignmentClockReference1Text, Me.HourDateTimeUtc.ToString, Me.ClockReference.ToString)
        Else
            Return String.Format("{0} {1}", Me.HourDateTimeUtc.ToString, Me.ClockInfo.ToString)
        End If
    End Function

    Private _SetReference As Integer
    Private _HourDateTimeUtc As Date
    Private _ClockReference As Integer
    Private _ClockInfo As ClockInfo


    Public ReadOnly Property WeekNumber As Integer
        Get
            ' Adds one to the GetWeekNumber result; for example a result of 4 gives week 5.
            Return GetWeekNumber(HourDateTimeUtc) + 1
        End Get
    End Property

    Public Function IsInWeek(weekNumber As Integer) As Boolean
        ' Uses the same expression as WeekNumber, so IsInWeek(5) is true exactly when WeekNumber
        ' is 5.
        Return GetWeekNumber(Me.HourDateTimeUtc) + 1 = weekNumber
    End Function

End Class
End Namespace
