' A note that can be limited to a window of dates and a daily window of times, tested against a
' given moment by IsValidFor and against the local clock by IsValidNow. Each range setter raises
' its own change and then IsValidNow, so bound views re-check validity. The date setters keep the
' start no later than the end by pulling the other bound along. Xml writes the dateRange and
' timeRange elements only while their flags are set, and SetXml reads them back after the base
' note's content.
Imports System.Runtime.Serialization
Imports System.Xml.Linq

''' <remarks>
''' DAYOFWEEK ETC IS CURRENTLY A CUT AND PASTE FOR EVENTNOTE
''' </remarks>
<DataContract()>
Public Class MediaNote
    Inherits ItemNote

    Private _HasDateRange As Boolean
    <DataMember(EmitDefaultValue:=False)>
    Public Property HasDateRange As Boolean
        Get
            Return _HasDateRange
        End Get
        Set(value As Boolean)
            If Not _HasDateRange.Equals(value) Then
                _HasDateRange = value
                NotifyPropertyChanged("HasDateRange")
                NotifyRangesChanged()
            End If
        End Set
    End Property

    Private _StartDateTime As DateTime
    <DataMember(EmitDefaultValue:=False)>
    Public Property StartDateTime As DateTime
        Get
            Return _StartDateTime
        End Get
        Set(value As Date)
            If Not _StartDateTime.Equals(value) Then
                _StartDateTime = value
                NotifyPropertyChanged("StartDateTime")
                ' The end is moved through its property, so its change is raised too; its own
                ' check then finds no conflict, so the two setters do not call each other again.
                If _StartDateTime > _EndDateTime Then EndDateTime = _StartDateTime
                NotifyRangesChanged()
            End If
        End Set
    End Property

    Private _EndDateTime As DateTime
    <DataMember(EmitDefaultValue:=False)>
    Public Property EndDateTime As DateTime
        Get
            Return _EndDateTime
        End Get
        Set(value As Date)
            If Not _EndDateTime.Equals(value) Then
                _EndDateTime = value
                NotifyPropertyChanged("EndDateTime")
                ' The mirror of the StartDateTime rule: an end before the start drags the start
                ' back to it.
                If _EndDateTime < _StartDateTime Then StartDateTime = _EndDateTime
                NotifyRangesChanged()
            End If
        End Set
    End Property

    Private _HasTimeRange As Boolean
    <DataMember(EmitDefaultValue:=False)>
    Public Property HasTimeRange As Boolean
        Get
            Return _HasTimeRange
        End Get
        Set(value As Boolean)
            If Not _HasTimeRange.Equals(value) Then
                _HasTimeRange = value
                NotifyPropertyChanged("HasTimeRange")
                NotifyRangesChanged()
            End If
        End Set
    End Property

    Private _StartTime As TimeSpan
    <DataMember(EmitDefaultValue:=False)>
    Public Property StartTime As TimeSpan
        Get
            Return _StartTime
        End Get
        Set(value As TimeSpan)
            If Not _StartTime.Equals(value) Then
                _StartTime = value
                NotifyPropertyChanged("StartTime")
                NotifyRangesChanged()
            End If
        End Set
    End Property

    Private _EndTime As TimeSpan
    <DataMember(EmitDefaultValue:=False)>
    Public Property EndTime As TimeSpan
        Get
            Return _EndTime
        End Get
        Set(value As TimeSpan)
            If Not _EndTime.Equals(value) Then
                _EndTime = value
                NotifyPropertyChanged("EndTime")
                NotifyRangesChanged()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Every range change can alter the answer of IsValidNow, so each setter calls this after its
    ''' own notification.
    ''' </summary>
    Private Sub NotifyRangesChanged()
        NotifyPropertyChanged("IsValidNow")
    End Sub

    ''' <summary>
    ''' Boolean indication of whether the note is valid for the current date and time.
    ''' </summary>
    Public ReadOnly Property IsValidNow() As Boolean
        Get
            Return IsValidFor(Date.Now)
        End Get
    End Property

    Public Function IsValidFor(testDateTime As DateTime) As Boolean
        ' DateTime comparison ignores Kind, so a UTC moment is shifted to local time to match the
        ' local bounds built by the constructors.
        If testDateTime.Kind = DateTimeKind.Utc Then testDateTime = testDateTime.ToLocalTime
        ' Both bounds are inclusive, and the full date and time are compared, so the default end
        ' of Sunday 23:59:59 still admits a Sunday evening.
        If _HasDateRange AndAlso (testDateTime < _StartDateTime Or testDateTime > _EndDateTime) Then Return False
        ' Only the time of day is tested, so the window repeats every day; with 06:00 to 10:00,
        ' 09:59 passes and 10:00:30 fails, on any date.
        If _HasTimeRange AndAlso (testDateTime.TimeOfDay < _StartTime Or testDateTime.TimeOfDay > _EndTime) Then Return False
        Return True
    End Function

    Public Sub New()
        ' DayOfWeek counts Sunday as 0, so (day + 6) Mod 7 gives the days back to Monday: Sunday
        ' gives 6, Wednesday gives 2, Monday gives 0.
        _StartDateTime = DateTime.Now.Date.AddDays(-((DateTime.Now.Date.DayOfWeek + 6) Mod 7)) 'Start of the current week (Monday)
        ' The Monday plus seven days minus one second is Sunday 23:59:59. The fields are set
        ' directly, so no change events fire during construction.
        _EndDateTime = DateTime.Now.Date.AddDays(-((DateTime.Now.Date.DayOfWeek + 6) Mod 7) + 7).AddSeconds(-1)
        _EndTime = New TimeSpan(23, 59, 59)
    End Sub
    ''' <summary>
    ''' The same weekly and all-day defaults are applied after the base note is built from the text
    ''' and type.
    ''' </summary>
    Public Sub New(newNotes As String, newType As NoteType.NotesTypeEnum)
        MyBase.New(newNotes, newType)
        _StartDateTime = DateTime.Now.Date.AddDays(-((DateTime.Now.Date.DayOfWeek + 6) Mod 7)) 'Start of the current week (Monday)
        _EndDateTime = DateTime.Now.Date.AddDays(-((DateTime.Now.Date.DayOfWeek + 6) Mod 7) + 7).AddSeconds(-1)
        _EndTime = New TimeSpan(23, 59, 59)
    End Sub

    Public Overrides ReadOnly Property Xml() As XElement
        Get
            Dim returnX As XElement = MyBase.Xml
            If Me.HasDateRange Then
                Dim rangeX As New XElement(XName.Get("dateRange", ""))
                rangeX.Add(_StartDateTime.ToXElement("start"))
                rangeX.Add(_EndDateTime.ToXElement("end"))
                returnX.Add(rangeX)
            End If
            If Me.HasTimeRange Then
                Dim rangeX As New XElement(XName.Get("timeRange", ""))
                rangeX.Add(_StartTime.ToXElement("start"))
                rangeX.Add(_EndTime.ToXElement("end"))
                returnX.Add(rangeX)
            End If
            Return returnX
        End Get
    End Property

    Public Overrides Function SetXml(notesX As XElement) As Boolean
        ' When the base content cannot be read, the method stops before touching the ranges.
        If Not MyBase.SetXml(notesX) Then Return False
        Dim xe As XElement = notesX.Elements(XName.Get("dateRange", "")).FirstOrDefault
        ' A present element turns its flag on; an absent one leaves the flag as it was.
        If Not xe Is Nothing Then 'There is an xml setting for a date range
            Me.HasDateRange = True
            ' The current values act as defaults for a missing start or end child. The start is
            ' set first, so a start beyond the present end pushes the end along before the stored
            ' end is applied.
            Me.StartDateTime = xe.ReadSettingFromXml("start", Me._StartDateTime)
            Me.EndDateTime = xe.ReadSettingFromXml("end", Me._EndDateTime)
        End If
        xe = notesX.Elements(XName.Get("timeRange", "")).FirstOrDefault
        If Not xe Is Nothing Then 'There is an xml setting for a time range
            Me.HasTimeRange = True
            Me.StartTime = xe.ReadSettingFromXml("start", Me._StartTime)
            Me.EndTime = xe.ReadSettingFromXml("end", Me._EndTime)
        End If
        Return True
    End Function
End Class
