Imports System.ComponentModel
Imports GaldeLio.MyriadDatabaseCore6.Schedule

Namespace Schedule
''' <summary>
''' Used to display the clocks programed for a given hour through the course of a week
''' </summary>
''' <remarks></remarks>
Public Class HourAssignmentViewModel
    Implements INotifyPropertyChanged
    ''' <summary>
    ''' Lets the user know that something in their dictionary has changed
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Public Event PropertyChanged(sender As System.Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub
    ''' <summary>
    ''' The hour number (24-hour notation)
    ''' </summary>
    ''' <remarks></remarks>
    Private _HourNumber As Integer
    ''' <summary>
    ''' The hour number (24-hour notation)
    ''' </summary>
    ''' <value>The hour number (24-hour notation)</value>
    ''' <returns>The hour number (24-hour notation)</returns>
    ''' <remarks></remarks>
    Public Property HourNumber As Integer
        Get
            Return _HourNumber
        End Get
        Set(ByVal value As Integer)
            ' No change notification is raised, so changing the hour after binding does not
            ' refresh HourNumber or HourCaption.
            _HourNumber = value
        End Set
    End Property
    ''' <summary>
    ''' A 24-hour stamp of the hour (includes leading zero)
    ''' </summary>
    ''' <value></value>
    ''' <returns>A 24-hour stamp of the hour (includes leading zero)</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property HourCaption As String
        Get
            ' The date is fixed and used only to format the hour. "HH" pads to two digits, so 7
            ' gives "07" and 13 gives "13". HourNumber must be 0 to 23, or the Date constructor
            ' throws ArgumentOutOfRangeException.
            Return New Date(2000, 1, 1, HourNumber, 0, 0).ToString("HH")
        End Get
    End Property
    ''' <summary>
    ''' Return the caption as the string function
    ''' </summary>
    ''' <returns>Return the caption as the string function</returns>
    ''' <remarks></remarks>
    Public Overrides Function ToString() As String
        ' Lists that show this object without a template display the two-digit hour.
        Return HourCaption
    End Function

    ''' <summary>
    ''' Array of information for each day
    ''' </summary>
    ''' <remarks></remarks>
    Public Property DayHourAssignments As ClockInfo()
    ''' <summary>
    ''' Set the assignment for a given day
    ''' </summary>
    ''' <param name="dayIndex"></param>
    ''' <param name="info"></param>
    ''' <remarks></remarks>
    Public Sub SetHourAssignment(ByVal dayIndex As Integer, ByVal info As ClockInfo)
        ' Day indices outside 0 to 6 are ignored without error. Index 0 is Sunday, the same
        ' numbering as DayOfWeek.
        If (dayIndex < 0) Or (dayIndex > 6) Then Return
        ' Requires DayHourAssignments to hold at least seven slots. The constructor guarantees
        ' this, but assigning a shorter array or Nothing to the property breaks it.
        DayHourAssignments(dayIndex) = info
        ' The notified name is built from the index, so day 3 gives "DayHourAssignment3". It must
        ' match the per-day property names below. Replacing the whole array through
        ' DayHourAssignments raises none of these notifications.
        NotifyPropertyChanged("DayHourAssignment" + dayIndex.ToString("0"))
    End Sub
    ''' <summary>
    ''' The DayHourAssignment for Sunday (0)
    ''' </summary>
    ''' <value></value>
    ''' <returns>The DayHourAssignment for Sunday (0)</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property DayHourAssignment0 As ClockInfo
        Get
            ' A slot that has not been set returns Nothing.
            Return DayHourAssignments(0)
        End Get
    End Property
    ''' <summary>
    ''' The DayHourAssignment for Monday (1)
    ''' </summary>
    ''' <value></value>
    ''' <returns>The DayHourAssignment for Monday (1)</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property DayHourAssignment1 As ClockInfo
        Get
            Return DayHourAssignments(1)
        End Get
    End Property
    ''' <summary>
    ''' The DayHourAssignment for Tuesday (2)
    ''' </summary>
    ''' <value></value>
    ''' <returns>The DayHourAssignment for Tuesday (2)</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property DayHourAssignment2 As ClockInfo
        Get
            Return DayHourAssignments(2)
        End Get
    End Property
    ''' <summary>
    ''' The DayHourAssignment for Wednesday (3)
    ''' </summary>
    ''' <value></value>
    ''' <returns>The DayHourAssignment for Wednesday (3)</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property DayHourAssignment3 As ClockInfo
        Get
            Return DayHourAssignments(3)
        End Get
    End Property
    ''' <summary>
    ''' The DayHourAssignment for Thursday (4)
    ''' </summary>
    ''' <value></value>
    ''' <returns>The DayHourAssignment for Thursday (4)</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property DayHourAssignment4 As ClockInfo
        Get
            Return DayHourAssignments(4)
        End Get
    End Property
    ''' <summary>
    ''' The DayHourAssignment for Friday (5)
    ''' </summary>
    ''' <value></value>
    ''' <returns>The DayHourAssignment for Friday (5)</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property DayHourAssignment5 As ClockInfo
        Get
            Return DayHourAssignments(5)
        End Get
    End Property
    ''' <summary>
    ''' The DayHourAssignment for Saturday (6)
    ''' </summary>
    ''' <value></value>
    ''' <returns>The DayHourAssignment for Saturday (6)</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property DayHourAssignment6 As ClockInfo
        Get
            Return DayHourAssignments(6)
        End Get
    End Property
    ''' <summary>
    ''' Create a new hour assignment
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        ' VB array bounds are upper bounds, so (6) makes seven slots, 0 to 6, one per day. All
        ' slots start as Nothing.
        DayHourAssignments = New ClockInfo(6) {}
    End Sub
    ''' <summary>
    ''' Create a new hour assignment for a given hour
    ''' </summary>
    ''' <param name="hourNumber"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal hourNumber As Integer)
        ' Chains to the parameterless constructor first, so the day array exists before the hour
        ' is stored.
        Me.New()
        Me.HourNumber = hourNumber
    End Sub
End Class
End Namespace
