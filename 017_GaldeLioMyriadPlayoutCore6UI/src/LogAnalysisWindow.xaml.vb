Imports GaldeLio.MyriadDatabaseCore6.Stations

''' <summary>
''' Analyses a station's log over a range of days (seven from the start date unless changed): the
''' hour summary of each hour in it. Stations without Schedule Pro have no analysis.
''' </summary>
Public Class LogAnalysisWindow

    Private ReadOnly _MyriadDatabase As MyriadDatabase
    Private ReadOnly _StationInfo As StationInfoViewModel
    Private ReadOnly _CurrentUser As MyriadUser

    Public Shared ReadOnly StartDateLocalProperty As DependencyProperty = DependencyProperty.Register(
        "StartDateLocal", GetType(Date), GetType(LogAnalysisWindow), New PropertyMetadata(Date.Today))

    Public Shared ReadOnly EndDateLocalProperty As DependencyProperty = DependencyProperty.Register(
        "EndDateLocal", GetType(Date), GetType(LogAnalysisWindow), New PropertyMetadata(Date.Today.AddDays(7).AddSeconds(-1)))

    Public Property StartDateLocal As Date
        Get
            Return CDate(GetValue(StartDateLocalProperty))
        End Get
        Set(value As Date)
            SetValue(StartDateLocalProperty, value)
        End Set
    End Property

    Public Property EndDateLocal As Date
        Get
            Return CDate(GetValue(EndDateLocalProperty))
        End Get
        Set(value As Date)
            SetValue(EndDateLocalProperty, value)
        End Set
    End Property

    Public Sub New(database As MyriadDatabase, stationInfo As StationInfoViewModel, currentUser As MyriadUser)
        _MyriadDatabase = database
        _StationInfo = stationInfo
        _CurrentUser = currentUser
        InitializeComponent()
        Title = DbCoreUIShared.GetWindowTitle(My.Resources.DatabaseResources.LogAnalysisText, stationInfo?.Model?.StationName)
    End Sub

    Private Async Sub Me_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        If _MyriadDatabase Is Nothing OrElse _StationInfo?.Model Is Nothing Then
            Close()
            Return
        End If
        If Not Await _MyriadDatabase.IsStationFeatureEnabledAsync(_StationInfo.Model.StationId, EnablerCodeFeaturesFlags.SchedulePlus) Then
            MessageBox.Show(My.Resources.PlayoutStringResources.ThisStationNotEnabledForScheduleProSoNotAbleToShowLogAnalysisText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Information)
            Close()
        End If
    End Sub

    Private Sub AnalyseButton_Click(sender As Object, e As RoutedEventArgs) Handles AnalyseButton.Click
        If EndDateLocal < StartDateLocal Then Return
        Dim log As MyriadLog = _MyriadDatabase.GetSharedPlayoutLog(_StationInfo.Model.StationId, False)
        MyriadDatabaseCore6.UI.Reports.ScheduledLog.RunScheduleLogHourSummaryReport(Me, log, _MyriadDatabase, StartDateLocal.ToUniversalTime(), EndDateLocal.ToUniversalTime(), False)
    End Sub

    Private Sub CloseButton_Click(sender As Object, e As RoutedEventArgs) Handles CloseButton.Click
        Close()
    End Sub

End Class
