' Defines the common pieces of the reports: a flat export row built from a play-log view model, an
' abstract report base, and the row types that reports fill. The base keeps DisplayTitle in step
' with TitlePrefix and the run dates, and raises change notifications for both.
' CreateReportWorkAsync records metrics around the subclass's DoCreateReportWorkAsync, which fills
' the caller's list. Set StartDateUtc and EndDateUtc before TitlePrefix, or call
' UpdateDisplayTitle afterwards, because only the TitlePrefix setter rebuilds the title.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Runtime.Caching
Imports System.Threading
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Export
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.MyriadMediaEngineCore6.PlayHistory
Namespace Reports
Public Class PlayLogExportItem
    Public Property StartDate As String
    Public Property StartTime As String
    Public Property StartDateUtc As String
    Public Property Duration As Double
    Public Property MediaId As Integer
    Public Property Title As String
    Public Property ArtistName As String
    Public Property StationId As Integer
    Public Property StationName As String
    Public Property Location As String
    Public Property LocationNetworkName As String
    Public Property Login As String
    Public Property OnAir As String
    Public Property PlayMode As String
    Public Property Preview As Boolean
    Public Property Reference As String
    Public Property Player As Integer
    Public Property Stretch As String
    Public Property Hardware As String
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Copies the view model into plain strings and numbers for export. StartDate is the local
    ''' calendar date of the UTC start in the short date pattern. StartDateUtc keeps the exact UTC
    ''' instant in round-trip "o" form. Duration is whole played time in seconds, so a play of 3
    ''' minutes 30 seconds gives 210.
    ''' </summary>
    Public Sub New(playlogVm As GaldeLio.MyriadMediaEngineCore6.PlayHistory.PlayLogItemViewModel)
        With playlogVm
            StartDate = .PlayLog.StartDateTimeUtc.ToLocalTime.Date.ToShortDateString
            StartTime = .StartDateLocal.TimeOfDay.TrimmedTime(TrimTimeParts.LHoursMinsSecs)
            StartDateUtc = .PlayLog.StartDateTimeUtc.ToString("o")
            Duration = .PlayLog.PlayedDuration.TotalSeconds
            Stretch = .StretchCaption
            MediaId = .PlayLog.MediaId
            Title = .ItemTitle
            ArtistName = .FirstArtistName
            StationId = .PlayLog.StationId
            StationName = .StationName
            Location = .LocationName
            LocationNetworkName = .LocationNetworkName
            Login = .PlayLog.MyriadLoginName
            OnAir = .OnAirCaption
            PlayMode = .PlayLog.PlayMode.ToString
            Preview = .PlayLog.PreviewMode
            Reference = .PlayLog.ExtSchedulerReference
            Player = .PlayLog.PlayerNumber
            ' Hardware is filled only when the state is non-empty and starts with "{", so any
            ' other text leaves it Nothing. In Visual Basic, Nothing > "" is False, so this test
            ' guards FirstOrDefault against a missing value.
            If .PlayLog.HardwareState > "" AndAlso CStr(.PlayLog.HardwareState.FirstOrDefault) = "{" Then
                Hardware = .PlayLog.HardwareState
            End If
        End With
    End Sub

End Class
Public MustInherit Partial Class ReportBase
    Implements INotifyPropertyChanged


    Public Enum ReferenceTypeEnum
        Unknown

        MediaId
    End Enum

    ''' <summary>
    ''' One watcher per report instance, used by CreateReportWorkAsync to send the "CreateReport"
    ''' event.
    ''' </summary>
    Protected _MetricWatcher As New ObjectWatcher(Me)
    Public MustOverride ReadOnly Property UsesRunDates As Boolean
    Public MustOverride ReadOnly Property StationId As Integer

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Private _TitlePrefix As String
    Public Overridable Property TitlePrefix As String
        Get
            Return _TitlePrefix
        End Get
        Set(value As String)
            ' A Nothing prefix always takes the new value and raises the event, even when the new
            ' value is also Nothing. A changed prefix then rebuilds DisplayTitle.
            If _TitlePrefix Is Nothing OrElse Not _TitlePrefix.Equals(value) Then
                _TitlePrefix = value
                NotifyPropertyChanged("TitlePrefix")
                UpdateDisplayTitle()
            End If
        End Set
    End Property

    ''' <summary>
    ''' With run dates, the title becomes the prefix followed by " start to end", each date in local
    ''' time with the full date/short time "f" pattern. Without run dates, the title is the prefix
    ''' alone.
    ''' </summary>
    Public Sub UpdateDisplayTitle()
        If UsesRunDates Then
            DisplayTitle = TitlePrefix _
                & String.Format(" {0} to {1}", StartDateUtc.ToLocalTime.ToString("f"), EndDateUtc.ToLocalTime.ToString("f"))
        Else
            DisplayTitle = TitlePrefix
        End If
    End Sub

    Private _DisplayTitle As String
    Public Property DisplayTitle As String
        Get
            Return _DisplayTitle
        End Get
        Set(value As String)
            ' Follows the same rule as TitlePrefix: the event fires only on a real change, or
            ' whenever the stored value is Nothing.
            If _DisplayTitle Is Nothing OrElse Not _DisplayTitle.Equals(value) Then
                _DisplayTitle = value
                NotifyPropertyChanged("DisplayTitle")
            End If
        End Set
    End Property

    Public Property EndDateUtc As DateTime
    Public Property NotesText As String = ""
    Public Property SilentMode As Boolean

    ''' <summary>
    ''' Both print hooks return Nothing unless a subclass overrides them.
    ''' </summary>
    Public Overridable Function GetPrintColumns() As List(Of DynamicGridPaginator.ColumnDef)
        Return Nothing
    End Function
    Public Overridable Function GetPrintRowValues(results As ObservableCollection(Of ReportItem)) As List(Of List(Of String))
        Return Nothing
    End Function

    Public Property StartDateUtc As DateTime
    ''' <summary>
    ''' These are display switches with defaults: group-by and alternating rows on, filters off.
    ''' Subclasses can override each one.
    ''' </summary>
    Public Overridable ReadOnly Property ShowGroupBy As Boolean = True
    Public Overridable ReadOnly Property ShowFilters As Boolean = False
    Public Overridable ReadOnly Property ShowAlternatingRowColors As Boolean = True

    Public Overridable ReadOnly Property ReferenceType As ReferenceTypeEnum = ReferenceTypeEnum.Unknown

    ''' <summary>
    ''' A Nothing list returns False at once, with no subclass call and no metric sent. NumberHours
    ''' rounds the run span up, so 25.5 hours gives 26. Result and Count are written after the
    ''' subclass returns, so they replace any keys of the same name that it added. Count is
    ''' therefore the number of items after filling.
    ''' </summary>
    Public Async Function CreateReportWorkAsync(results As IList(Of ReportItem), progress As ProgressClass, ct As CancellationToken) As Task(Of Boolean)

        If results Is Nothing Then Return False
        Dim props As New Dictionary(Of String, String)
        Dim metrics As New Dictionary(Of String, Double)
        If UsesRunDates Then metrics("NumberHours") = Math.Ceiling((EndDateUtc - StartDateUtc).TotalHours)
        Dim rc = Await DoCreateReportWorkAsync(results, progress, props, metrics, ct)
        props("Result") = rc.ToString
        metrics("Count") = results.Count
        _MetricWatcher.TrackEvent("CreateReport", props, metrics)
        Return rc
    End Function

    ''' <summary>
    ''' Subclasses fill results, may add their own props and metrics, and report success through the
    ''' Boolean.
    ''' </summary>
    Protected MustOverride Function DoCreateReportWorkAsync(results As IList(Of ReportItem), progress As ProgressClass, props As Dictionary(Of String, String), metrics As Dictionary(Of String, Double), ct As CancellationToken) As Task(Of Boolean)

End Class
Public Class ReportItem
    Public Reference As Object

    Public Property FirstColumn As String
    Public Property SecondColumn As String
    Public Property ThirdColumn As String
    Public Property FourthColumn As String
    Public Property FifthColumn As String
    Public Property SixthColumn As String

    Public Sub New()

    End Sub

    Public Sub New(newFirstColumn As String, newSecondColumn As String)
        FirstColumn = newFirstColumn
        SecondColumn = newSecondColumn
    End Sub

    Public Sub New(newReference As Object, newFirstColumn As String, newSecondColumn As String)
        Reference = newReference
        FirstColumn = newFirstColumn
        SecondColumn = newSecondColumn
    End Sub

    ''' <summary>
    ''' Missing columns become empty and the joined text is trimmed, so FirstColumn "A" with no
    ''' SecondColumn gives "A" rather than "A ".
    ''' </summary>
    Public Overrides Function ToString() As String
        Return String.Format(
            "{0} {1}", If(FirstColumn, ""), If(SecondColumn, "")).Trim()
    End Function
End Class
Public Class StationReportItem
    Inherits ReportItem

    ''' <summary>
    ''' The station number is stored beside the row's column text. Each constructor passes the
    ''' column arguments on to ReportItem unchanged.
    ''' </summary>
    Public StationId As Integer

    Public Sub New()

    End Sub
    Public Sub New(stationId As Integer, newFirstColumn As String, newSecondColumn As String)
        MyBase.New(newFirstColumn, newSecondColumn)
        Me.StationId = stationId
    End Sub
    Public Sub New(stationId As Integer, newReference As Object, newFirstColumn As String, newSecondColumn As String)
        MyBase.New(newReference, newFirstColumn, newSecondColumn)
        Me.StationId = stationId
    End Sub

End Class
End Namespace
