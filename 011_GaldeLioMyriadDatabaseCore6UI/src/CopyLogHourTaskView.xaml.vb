' Provides the editor for a task that copies a run of log hours from a source station and start
' hour to a destination station and start hour, held in a CopyLogHourTaskParams object. The
' constructor restores these parameters from the task's JSON or falls back to defaults.
' InitialiseViewAsync needs MyriadDatabase already set: it loads the enabled stations and raises
' negative station ids to zero. ValidateTaskParams writes both start expressions back into the
' parameters. When source and destination are the same station, it also rejects hour ranges that
' overlap. TaskParams and its typed alias Params read one backing field.
Imports System.ComponentModel
Imports GaldeLio.Common6.UI
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadDatabaseCore6.MyriadTasks
Imports GaldeLio.MyriadDatabaseCore6.MyriadTasks.CopyLogHourMyriadTask
Public Class CopyLogHourTaskView
    Inherits System.Windows.Controls.UserControl
    Implements INotifyPropertyChanged
    Implements IMyriadTaskView
#Region "Implemet INotifyProperyChanged"
    Public Event PropertyChanged As PropertyChangedEventHandler _
Implements INotifyPropertyChanged.PropertyChanged
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As [String])
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub
#End Region
#Region "MyriadDatabase"
    Private _MyriadDatabase As MyriadDatabase
    Public Property MyriadDatabase As MyriadDatabase Implements IMyriadTaskView.MyriadDatabase
        Get
            Return Me._MyriadDatabase
        End Get
        Set(value As MyriadDatabase)
            Me._MyriadDatabase = value
        End Set
    End Property
#End Region
#Region "CurrentUser"
    Private _CurrentUser As MyriadUser
    Public Property CurrentUser As MyriadUser Implements IMyriadTaskView.CurrentUser
        Get
            Return Me._CurrentUser
        End Get
        Set(value As MyriadUser)
            If Me._CurrentUser Is Nothing OrElse Not Me._CurrentUser.Equals(value) Then
                Me._CurrentUser = value
                NotifyPropertyChanged("CurrentUser")
            End If
        End Set
    End Property
#End Region
#Region "DirectoryDatabase"
    Private _DirectoryDatabase As DirectoryDatabase
    Public Property DirectoryDatabase As DirectoryDatabase Implements IMyriadTaskView.DirectoryDatabase
        Get
            Return Me._DirectoryDatabase
        End Get
        Set(value As DirectoryDatabase)
            If Me._DirectoryDatabase Is Nothing OrElse Not Me._DirectoryDatabase.Equals(value) Then
                Me._DirectoryDatabase = value
                NotifyPropertyChanged("DirectoryDatabase")
            End If
        End Set
    End Property
#End Region
#Region "TaskParams"
    Private _TaskParams As CopyLogHourTaskParams
    Public Property TaskParams As MyriadTaskParamsBase Implements IMyriadTaskView.TaskParams
        Get
            Return Me._TaskParams
        End Get
        Set(value As MyriadTaskParamsBase)
            ' Setting TaskParams also announces Params because both read the same field. A value
            ' of another params subtype makes DirectCast throw InvalidCastException.
            If Me._TaskParams Is Nothing OrElse Not Me._TaskParams.Equals(value) Then
                Me._TaskParams = DirectCast(value, CopyLogHourTaskParams)
                NotifyPropertyChanged("TaskParams")
                NotifyPropertyChanged("Params")
            End If
        End Set
    End Property
#End Region
#Region "Params"
    Public ReadOnly Property Params As CopyLogHourTaskParams
        Get
            Return Me._TaskParams
        End Get
    End Property
#End Region
#Region "Constructor"
    Public Sub New(taskInfo As MyriadTaskInfo)
        InitializeComponent()
        Try
            ' If turns a JSON result of Nothing into fresh defaults, and the Catch does the same
            ' for any deserialization exception, so the constructor never leaves _TaskParams as
            ' Nothing.
            Me.TaskParams = If(Newtonsoft.Json.JsonConvert.DeserializeObject(Of CopyLogHourTaskParams)(taskInfo?.ParamsString), New CopyLogHourTaskParams())
        Catch ex As Exception
            Me.TaskParams = New CopyLogHourTaskParams()
        End Try
    End Sub
#End Region
#Region "InitialiseViewAsync"
    Public Async Function InitialiseViewAsync(isNew As Boolean) As Task Implements IMyriadTaskView.InitialiseViewAsync
        Await Task.CompletedTask
        Me.AllStationInfos = Me.MyriadDatabase.Stations.Values.Where(Function(s) s.IsEnabled).ToList()
        If Me._TaskParams IsNot Nothing Then
            ' Negative station ids, such as -1, are raised to 0 before the view uses them.
            If Me._TaskParams.SourceStationId < 0 Then Me._TaskParams.SourceStationId = 0
            If Me._TaskParams.DestStationId < 0 Then Me._TaskParams.DestStationId = 0
        End If
    End Function
#End Region
#Region "ValidateTaskParams"
    Public Sub ValidateTaskParams() Implements IMyriadTaskView.ValidateTaskParams
        With Me._TaskParams
            ' The source start is written through the MyriadTaskParamsWithLogHourDate type, so the
            ' params object must be castable to it or this line throws. Both strings are stored
            ' even if the overlap check below throws.
            DirectCast(Me._TaskParams, MyriadTaskParamsWithLogHourDate).LogHourStartUtcString = Me.DOCSourceStartUtc.Expression
            .DestHourStartUtcString = Me.DOCDestStartUtc.Expression
            ' Overlap only matters when copying within one station, so any pair of start hours is
            ' accepted when the stations differ.
            If .SourceStationId = .DestStationId Then
                Dim dtLogHourStartUtc As Date = ParseDate(Me.DOCSourceStartUtc.Expression)
                Dim dtDestHourStartUtc As Date = ParseDate(Me.DOCDestStartUtc.Expression)
                Dim bLocalTimeSpansIntersect As Boolean
                ' Each range spans CopyHourCount hours from its start, and the ranges collide when
                ' one starts strictly inside the other; touching ends are allowed. For example,
                ' with CopyHourCount 3 and a source start of 10:00, a destination of 12:00
                ' overlaps because 13:00 is later than 12:00, while a destination of 13:00 does
                ' not.
                If dtLogHourStartUtc < dtDestHourStartUtc AndAlso dtLogHourStartUtc.AddHours(.CopyHourCount) > dtDestHourStartUtc Then
                    bLocalTimeSpansIntersect = True
                ElseIf dtDestHourStartUtc < dtLogHourStartUtc AndAlso dtDestHourStartUtc.AddHours(.CopyHourCount) > dtLogHourStartUtc Then
                    bLocalTimeSpansIntersect = True
                ElseIf dtLogHourStartUtc = dtDestHourStartUtc Then
                    bLocalTimeSpansIntersect = True
                End If
                If bLocalTimeSpansIntersect Then Throw New ArgumentException(Global.GaldeLio.MyriadDatabaseCore6.UI.My.Resources.DatabaseResources.WhenCopyingLogToSameStationDestinationTimePeriodCannotIntersectWithSourceTimePeriodText)
            End If
        End With
    End Sub
#End Region
#Region "TimeSpansIntersectWithWidth"
    ''' <summary>
    ''' Places each span on the x-axis of a one-unit-high WPF Rect measured in ticks and intersects
    ''' them in place. A disjoint pair becomes Rect.Empty, whose Width is negative infinity, and
    ''' spans that only touch give width 0, so both return False. A negative duration makes the Rect
    ''' constructor throw.
    ''' </summary>
    Public Function TimeSpansIntersectWithWidth(periodStart As TimeSpan, periodDuration As TimeSpan, testStart As TimeSpan, testDuration As TimeSpan) As Boolean
        Dim defaultEventPeriod As New Windows.Rect(periodStart.Ticks, 0, periodDuration.Ticks, 1)
        Dim otherEventPeriod As New Windows.Rect(testStart.Ticks, 0, testDuration.Ticks, 1)
        otherEventPeriod.Intersect(defaultEventPeriod)
        Return otherEventPeriod.Width > 0
    End Function
#End Region
#Region "AllStationInfos"
    Private _AllStationInfos As List(Of StationInfo)
    Public Property AllStationInfos As List(Of StationInfo)
        Get
            Return Me._AllStationInfos
        End Get
        Set(value As List(Of StationInfo))
            ' Because list equality is by reference, each InitialiseViewAsync call builds a new
            ' list and so always triggers a notification.
            If Me._AllStationInfos Is Nothing OrElse Not Me._AllStationInfos.Equals(value) Then
                Me._AllStationInfos = value
                NotifyPropertyChanged("AllStationInfos")
            End If
        End Set
    End Property
#End Region
End Class
