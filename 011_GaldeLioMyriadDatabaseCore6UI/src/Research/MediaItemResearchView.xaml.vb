' A WPF user control that shows vote and play-count research for one media item and lets the user
' pick a time period for each and refresh it. The ResearchEngine dependency property is copied
' into a WithEvents field, so the control hears the engine's ResearchUpdated event and re-raises
' change notifications for the properties that depend on the data. SelectedVotingPeriod and
' SelectedNumberPlaysPeriod choose which period object from the engine's Research the period-item
' properties return, and the voting graph's axis bounds come from the chosen vote period. Two
' DelegateCommands run async reads on the engine and disable themselves while a read is running.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives

Imports Prism.Commands

Imports GaldeLio.MyriadDatabaseCore6.Research
Imports GaldeLio.Common6
Imports TheArtOfDev.HtmlRenderer.Core.Entities
Imports TheArtOfDev.HtmlRenderer.WPF

Namespace Research
Public Class MediaItemResearchView
    Inherits UserControl
    Implements INotifyPropertyChanged

#Region "Notify Property Change Implementation"

    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Property names are passed as strings, so renaming a property means changing every matching
    ''' literal by hand.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

#End Region

#Region "ResearchEngine Property"

    ''' <summary>
    ''' The change callback is the only place the WithEvents field is kept in step with this
    ''' property's value.
    ''' </summary>
    Public Shared ReadOnly ResearchEngineProperty As DependencyProperty = DependencyProperty.Register("ResearchEngine", GetType(ResearchEngine), GetType(MediaItemResearchView), New PropertyMetadata(AddressOf OnResearchEngineChanged))

    Public Property ResearchEngine As ResearchEngine
        Get
            Return GetValue(ResearchEngineProperty)
        End Get
        Set(value As ResearchEngine)
            SetValue(ResearchEngineProperty, value)
        End Set
    End Property

    ''' <summary>
    ''' Assigning this field detaches the ResearchUpdated handler from the previous engine and
    ''' attaches it to the new one, which the dependency property alone would not do.
    ''' </summary>
    Private WithEvents _ResearchEngine As ResearchEngine

    Private Shared Sub OnResearchEngineChanged(d As DependencyObject, e As DependencyPropertyChangedEventArgs)

        Dim researchControl As MediaItemResearchView = TryCast(d, MediaItemResearchView)

        If researchControl IsNot Nothing Then

            ' e.NewValue is typed Object, so the assignment below relies on VB's implicit
            ' conversion, and a Nothing value simply leaves no engine attached.
            Dim newResearchEngine = e.NewValue

            researchControl._ResearchEngine = newResearchEngine

            ' Resets both periods when the engine changes: Total if the matching total is visible,
            ' otherwise Last30Days. For example, IsTotalVotesVisible = False selects Last30Days.
            ' The setters notify only when the value actually differs.
            researchControl.SelectedVotingPeriod = If(researchControl.IsTotalVotesVisible, SelectedPeriodEnum.Total, SelectedPeriodEnum.Last30Days)
            researchControl.SelectedNumberPlaysPeriod = If(researchControl.IsTotalPlaysVisible, SelectedPeriodEnum.Total, SelectedPeriodEnum.Last30Days)

        End If

    End Sub

    ''' <summary>
    ''' The notifications are posted through DispatchService instead of being raised directly on the
    ''' thread that raised the event. The two flags are checked separately, so both groups can
    ''' refresh together, and if neither flag is set nothing is raised.
    ''' </summary>
    Private Sub _ResearchEngine_ResearchUpdated(sender As ResearchEngine, e As MediaItemResearchChangedEventArgs) Handles _ResearchEngine.ResearchUpdated

        DispatchService.InvokeAsync(
            Sub()
                ' These are the same four names the SelectedVotingPeriod setter raises, because
                ' the period item and the axis bounds depend on freshly read data even when the
                ' period itself is unchanged.
                If e.OnlyVotesUpdated Then

                    NotifyPropertyChanged("SelectedVotingPeriod")
                    NotifyPropertyChanged("SelectedVotingPeriodItem")

                    NotifyPropertyChanged("MinVotingGraphYAxisValue")
                    NotifyPropertyChanged("MaxVotingGraphYAxisValue")

                End If

                If e.OnlyNumberPlaysUpdated Then

                    NotifyPropertyChanged("SelectedNumberPlaysPeriodItem")
                    NotifyPropertyChanged("SelectedNumberPlaysPeriod")

                End If
            End Sub)

    End Sub

#End Region

#Region "MyriadDatabase Property"

    Public Shared ReadOnly MyriadDatabaseProperty As DependencyProperty = DependencyProperty.Register("MyriadDatabase", GetType(MyriadDatabase), GetType(MediaItemResearchView), New PropertyMetadata(Nothing))

    Public Property MyriadDatabase As MyriadDatabase
        Get
            Return GetValue(MyriadDatabaseProperty)
        End Get
        Set(value As MyriadDatabase)
            SetValue(MyriadDatabaseProperty, value)
        End Set
    End Property

#End Region

#Region "CurrentUser Property"

    Public Shared ReadOnly CurrentUserProperty As DependencyProperty = DependencyProperty.Register("CurrentUser", GetType(MyriadUser), GetType(MediaItemResearchView), New PropertyMetadata(Nothing))

    Public Property CurrentUser As MyriadUser
        Get
            Return GetValue(CurrentUserProperty)
        End Get
        Set(value As MyriadUser)
            SetValue(CurrentUserProperty, value)
        End Set
    End Property

#End Region

#Region "Voting Period Property"

    ''' <summary>
    ''' There is no change callback, so toggling this value does not reset the period or trigger a
    ''' read. It is read only when an engine is assigned and when a refresh builds its parameters.
    ''' </summary>
    Public Shared ReadOnly IsTotalVotesVisibleProperty As DependencyProperty = DependencyProperty.Register("IsTotalVotesVisible", GetType(Boolean), GetType(MediaItemResearchView), New PropertyMetadata(Nothing))

    Public Property IsTotalVotesVisible As Boolean
        Get
            Return GetValue(IsTotalVotesVisibleProperty)
        End Get
        Set(value As Boolean)
            SetValue(IsTotalVotesVisibleProperty, value)
        End Set
    End Property

    Private _SelectedVotingPeriod As SelectedPeriodEnum

    Public Property SelectedVotingPeriod As SelectedPeriodEnum
        Get
            Return _SelectedVotingPeriod
        End Get
        Set(ByVal value As SelectedPeriodEnum)

            ' The equality guard avoids redundant notifications. The four names raised are those
            ' whose getters depend on the period.
            If Not _SelectedVotingPeriod.Equals(value) Then
                _SelectedVotingPeriod = value
                NotifyPropertyChanged("SelectedVotingPeriod")
                NotifyPropertyChanged("SelectedVotingPeriodItem")

                NotifyPropertyChanged("MinVotingGraphYAxisValue")
                NotifyPropertyChanged("MaxVotingGraphYAxisValue")
            End If

        End Set
    End Property

    Public ReadOnly Property MinVotingGraphYAxisValue As Double
        Get
            ' Mirrors the maximum so the vote axis is symmetric around zero; for example, a
            ' maximum of 15 gives -15.
            Return -1.0 * MaxVotingGraphYAxisValue
        End Get
    End Property

    Public ReadOnly Property MaxVotingGraphYAxisValue As Double
        Get
            ' Rounds the highest vote count up to a multiple of five: 12 gives Ceiling(2.4) × 5 =
            ' 15, and 10 stays 10. With no period item the value is 1.0, so the axis still has a
            ' non-zero range. A highest count of 0 gives 0 for both bounds.
            Return If(SelectedVotingPeriodItem Is Nothing, 1.0, Math.Ceiling(SelectedVotingPeriodItem.HighestVoteCount / 5.0) * 5.0)
        End Get
    End Property

    Public ReadOnly Property SelectedVotingPeriodItem As VotePeriod
        Get
            ' Evaluated on every read against the current engine. The null-conditionals return
            ' Nothing when no engine or no Research is loaded.
            Select Case SelectedVotingPeriod
                Case SelectedPeriodEnum.Last24Hours
                    Return ResearchEngine?.Research?.VotesLast24Hours
                Case SelectedPeriodEnum.Last30Days
                    Return ResearchEngine?.Research?.VotesLast30Days
                Case SelectedPeriodEnum.Last3Months
                    Return ResearchEngine?.Research?.VotesLast3Months
                Case SelectedPeriodEnum.Total
                    Return ResearchEngine?.Research?.VotesTotal
                Case Else
                    Return Nothing
            End Select
        End Get
    End Property

    Private _IsRefreshingVotingData As Boolean
    ''' <summary>
    ''' CanExecute reads the refreshing flag. Prism re-queries it only when RaiseCanExecuteChanged
    ''' is called, which is why RefreshVotingData calls it on entry and in Finally.
    ''' </summary>
    Private _RefreshVotingDataCommand As New DelegateCommand(AddressOf RefreshVotingData, AddressOf CanRefreshVotingData)

    ''' <summary>
    ''' Async Sub because it is a command handler. Any exception is caught and shown in a message
    ''' box instead of escaping. The engine is captured in a local so that changing ResearchEngine
    ''' during the await does not switch the target.
    ''' </summary>
    Private Async Sub RefreshVotingData()

        Dim engine = ResearchEngine

        If engine?.Research Is Nothing Then Exit Sub

        Try

            _IsRefreshingVotingData = True
            RefreshVotingDataCommand.RaiseCanExecuteChanged()

            ' The visibility flags tell the engine what to read. Nothing is taken from the awaited
            ' call; the view re-reads period items only when change notifications fire, such as
            ' those raised in the ResearchUpdated handler.
            Await engine.ReadVoteDataAsync(engine.Research, New ResearchItemParams With {.ReadTotalVotes = IsTotalVotesVisible, .ReadNumberPlays = IsTotalPlaysVisible})

        Catch ex As Exception

            MessageBox.Show(ex.Message)

        Finally

            ' Resetting in Finally re-enables the command even after a failed read.
            _IsRefreshingVotingData = False
            RefreshVotingDataCommand.RaiseCanExecuteChanged()

        End Try

    End Sub

    Public ReadOnly Property RefreshVotingDataCommand As DelegateCommand
        Get
            Return _RefreshVotingDataCommand
        End Get
    End Property

    Private Function CanRefreshVotingData() As Boolean
        Return Not _IsRefreshingVotingData
    End Function

#End Region

#Region "NumberPlays Property"

    Public Shared ReadOnly IsTotalPlaysVisibleProperty As DependencyProperty = DependencyProperty.Register("IsTotalPlaysVisible", GetType(Boolean), GetType(MediaItemResearchView), New PropertyMetadata(Nothing))

    Public Property IsTotalPlaysVisible As Boolean
        Get
            Return GetValue(IsTotalPlaysVisibleProperty)
        End Get
        Set(value As Boolean)
            SetValue(IsTotalPlaysVisibleProperty, value)
        End Set
    End Property

    Private _SelectedNumberPlaysPeriod As SelectedPeriodEnum

    Public Property SelectedNumberPlaysPeriod As SelectedPeriodEnum
        Get
            Return _SelectedNumberPlaysPeriod
        End Get
        Set(ByVal value As SelectedPeriodEnum)

            ' Only the two play-count names are raised; play counts have no derived axis bounds.
            If Not _SelectedNumberPlaysPeriod.Equals(value) Then
                _SelectedNumberPlaysPeriod = value
                NotifyPropertyChanged("SelectedNumberPlaysPeriod")
                NotifyPropertyChanged("SelectedNumberPlaysPeriodItem")
            End If

        End Set
    End Property

    ''' <summary>
    ''' Same lookup as the voting period item, against the play-count periods, returning Nothing
    ''' when no engine or research is present.
    ''' </summary>
    Public ReadOnly Property SelectedNumberPlaysPeriodItem As NumberPlaysPeriod
        Get
            Select Case SelectedNumberPlaysPeriod
                Case SelectedPeriodEnum.Last24Hours
                    Return ResearchEngine?.Research?.NumberPlaysLast24Hours
                Case SelectedPeriodEnum.Last30Days
                    Return ResearchEngine?.Research?.NumberPlaysLast30Days
                Case SelectedPeriodEnum.Last3Months
                    Return ResearchEngine?.Research?.NumberPlaysLast3Months
                Case SelectedPeriodEnum.Total
                    Return ResearchEngine?.Research?.NumberPlaysTotal
                Case Else
                    Return Nothing
            End Select
        End Get
    End Property

    Private _IsRefreshingNumberPlaysData As Boolean
    ''' <summary>
    ''' Has its own refreshing flag, so the play-count refresh and the voting refresh block only
    ''' themselves and can run at the same time.
    ''' </summary>
    Private _RefreshNumberPlaysDataCommand As New DelegateCommand(AddressOf RefreshNumberPlaysData, AddressOf CanRefreshNumberPlaysData)

    Private Async Sub RefreshNumberPlaysData()

        Dim engine = ResearchEngine

        If engine?.Research Is Nothing Then Exit Sub

        Try

            _IsRefreshingNumberPlaysData = True
            RefreshNumberPlaysDataCommand.RaiseCanExecuteChanged()

            ' Follows the voting refresh pattern but calls the engine's play-count read, with
            ' parameters built from both visibility flags.
            Await engine.ReadTotalPlaysDataAsync(engine.Research, New ResearchItemParams With {.ReadTotalVotes = IsTotalVotesVisible, .ReadTotalPlays = IsTotalPlaysVisible})

        Catch ex As Exception

            MessageBox.Show(ex.Message)

        Finally

            _IsRefreshingNumberPlaysData = False
            RefreshNumberPlaysDataCommand.RaiseCanExecuteChanged()

        End Try

    End Sub

    Public ReadOnly Property RefreshNumberPlaysDataCommand As DelegateCommand
        Get
            Return _RefreshNumberPlaysDataCommand
        End Get
    End Property

    Private Function CanRefreshNumberPlaysData() As Boolean
        Return Not _IsRefreshingNumberPlaysData
    End Function

#End Region

    ''' <summary>
    ''' Marks both the routed event and the HTML renderer's own link event as handled, which
    ''' suppresses the panel's default link handling, so a clicked link leads nowhere.
    ''' </summary>
    Private Sub HtmlPanel_LinkClicked(sender As Object, args As RoutedEventArgs(Of HtmlLinkClickedEventArgs))

        args.Handled = True
        args.Data.Handled = True

    End Sub

End Class
End Namespace
