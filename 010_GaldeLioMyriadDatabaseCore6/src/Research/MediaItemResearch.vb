' Holds the research data shown for one media item: its item and info view models, vote and play
' counts for the last 24 hours, 30 days, 3 months and in total, an information level for votes and
' for plays, and SmartInfo. Each property setter goes through NotifyPropertyChanged, raising
' PropertyChanged with the property's own name only when the stored value changes, so bound views
' refresh without repeated events. The object has no loading logic of its own. Callers fill the
' properties after construction, and may pass the item view model to the constructor.
Imports GaldeLio.MyriadDatabaseCore6.Editors
Imports GaldeLio.MyriadDatabaseCore6.Research

Namespace Research

#Region "Research"

#Region "MediaItemResearch"

    Public Class MediaItemResearch
        Implements ComponentModel.INotifyPropertyChanged

#Region "Notifiers"

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Protected Friend lets derived classes and other code in the assembly raise notices.
        ''' RaiseEvent does nothing when no handler is attached. propName must match the property
        ''' name exactly, because listeners match on that string.
        ''' </summary>
        Protected Friend Sub NotifyPropertyChanged(propName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
        End Sub

#Region "MediaItemViewModel"

        Private _MediaItemViewModel As MediaItemViewModel

        ''' <summary>
        ''' MediaItemViewModel
        ''' </summary>
        ''' <returns></returns>
        Public Property MediaItemViewModel As MediaItemViewModel
            Get
                Return _MediaItemViewModel
            End Get
            Set(value As MediaItemViewModel)
                ' Shared rule for every reference-typed setter. When the field is Nothing the
                ' Equals test is skipped, so any assignment raises the event, even Nothing over
                ' Nothing. Otherwise the current object's Equals decides, so "changed" means
                ' whatever that type's equality defines.
                If _MediaItemViewModel Is Nothing OrElse Not _MediaItemViewModel.Equals(value) Then
                    _MediaItemViewModel = value
                    NotifyPropertyChanged("MediaItemViewModel")
                End If

            End Set
        End Property

#End Region

#Region "MediaItemInfoViewModel"

        Private _MediaItemInfoViewModel As MediaItemInfoViewModel

        ''' <summary>
        ''' MediaItemInfoViewModel
        ''' </summary>
        ''' <returns></returns>
        Public Property MediaItemInfoViewModel As MediaItemInfoViewModel
            Get
                Return _MediaItemInfoViewModel
            End Get
            Set(value As MediaItemInfoViewModel)
                If _MediaItemInfoViewModel Is Nothing OrElse Not _MediaItemInfoViewModel.Equals(value) Then
                    _MediaItemInfoViewModel = value
                    NotifyPropertyChanged("MediaItemInfoViewModel")
                End If

            End Set
        End Property

#End Region

#Region "VoteInfoLevel"

        ''' <summary>
        ''' Enum field, so it starts at the enum's zero value rather than Nothing.
        ''' </summary>
        Private _VoteInfoLevel As ResearchInformationLevelEnum

        Public Property VoteInfoLevel As ResearchInformationLevelEnum
            Get
                Return _VoteInfoLevel
            End Get
            Set(ByVal value As ResearchInformationLevelEnum)
                ' Enum values cannot be Nothing, so only Equals is needed and assigning the
                ' current level raises nothing.
                If Not _VoteInfoLevel.Equals(value) Then
                    _VoteInfoLevel = value
                    NotifyPropertyChanged("VoteInfoLevel")
                End If

            End Set
        End Property

#End Region

#Region "VotesLast24Hours"

        ''' <summary>
        ''' Starts as Nothing until a caller assigns counts for this window. The 30-day, 3-month and
        ''' total fields below follow the same pattern.
        ''' </summary>
        Private _VotesLast24Hours As VotePeriod

        Public Property VotesLast24Hours As VotePeriod
            Get
                Return _VotesLast24Hours
            End Get
            Set(value As VotePeriod)
                If _VotesLast24Hours Is Nothing OrElse Not _VotesLast24Hours.Equals(value) Then
                    _VotesLast24Hours = value
                    NotifyPropertyChanged("VotesLast24Hours")
                End If

            End Set
        End Property

#End Region

#Region "VotesLast30Days"

        Private _VotesLast30Days As VotePeriod

        Public Property VotesLast30Days As VotePeriod
            Get
                Return _VotesLast30Days
            End Get
            Set(value As VotePeriod)
                If _VotesLast30Days Is Nothing OrElse Not _VotesLast30Days.Equals(value) Then
                    _VotesLast30Days = value
                    NotifyPropertyChanged("VotesLast30Days")
                End If

            End Set
        End Property

#End Region

#Region "VotesLast3Months"

        Private _VotesLast3Months As VotePeriod

        Public Property VotesLast3Months As VotePeriod
            Get
                Return _VotesLast3Months
            End Get
            Set(value As VotePeriod)
                If _VotesLast3Months Is Nothing OrElse Not _VotesLast3Months.Equals(value) Then
                    _VotesLast3Months = value
                    NotifyPropertyChanged("VotesLast3Months")
                End If

            End Set
        End Property

#End Region

#Region "VotesTotal"

        ''' <summary>
        ''' The all-time vote count, alongside the three fixed windows above.
        ''' </summary>
        Private _VotesTotal As VotePeriod

        ''' <summary>
        ''' VotesTotal
        ''' </summary>
        ''' <returns></returns>
        Public Property VotesTotal As VotePeriod
            Get
                Return _VotesTotal
            End Get
            Set(value As VotePeriod)
                If _VotesTotal Is Nothing OrElse Not _VotesTotal.Equals(value) Then
                    _VotesTotal = value
                    NotifyPropertyChanged("VotesTotal")
                End If

            End Set
        End Property

#End Region

#Region "NumberPlaysInfoLevel"

        ''' <summary>
        ''' Plays counterpart of VoteInfoLevel, with the same zero-value start and the same
        ''' Equals-only change test.
        ''' </summary>
        Private _NumberPlaysInfoLevel As ResearchInformationLevelEnum

        Public Property NumberPlaysInfoLevel As ResearchInformationLevelEnum
            Get
                Return _NumberPlaysInfoLevel
            End Get
            Set(ByVal value As ResearchInformationLevelEnum)
                If Not _NumberPlaysInfoLevel.Equals(value) Then
                    _NumberPlaysInfoLevel = value
                    NotifyPropertyChanged("NumberPlaysInfoLevel")
                End If

            End Set
        End Property

#End Region

#Region "NumberPlaysLast24Hours"

        ''' <summary>
        ''' Play counts use the same four windows as votes, with NumberPlaysPeriod in place of
        ''' VotePeriod.
        ''' </summary>
        Private _NumberPlaysLast24Hours As NumberPlaysPeriod

        Public Property NumberPlaysLast24Hours As NumberPlaysPeriod
            Get
                Return _NumberPlaysLast24Hours
            End Get
            Set(value As NumberPlaysPeriod)
                If _NumberPlaysLast24Hours Is Nothing OrElse Not _NumberPlaysLast24Hours.Equals(value) Then
                    _NumberPlaysLast24Hours = value
                    NotifyPropertyChanged("NumberPlaysLast24Hours")
                End If

            End Set
        End Property

#End Region

#Region "NumberPlaysLast30Days"

        Private _NumberPlaysLast30Days As NumberPlaysPeriod

        Public Property NumberPlaysLast30Days As NumberPlaysPeriod
            Get
                Return _NumberPlaysLast30Days
            End Get
            Set(value As NumberPlaysPeriod)
                If _NumberPlaysLast30Days Is Nothing OrElse Not _NumberPlaysLast30Days.Equals(value) Then
                    _NumberPlaysLast30Days = value
                    NotifyPropertyChanged("NumberPlaysLast30Days")
                End If

            End Set
        End Property

#End Region

#Region "NumberPlaysLast3Months"

        Private _NumberPlaysLast3Months As NumberPlaysPeriod

        Public Property NumberPlaysLast3Months As NumberPlaysPeriod
            Get
                Return _NumberPlaysLast3Months
            End Get
            Set(value As NumberPlaysPeriod)
                If _NumberPlaysLast3Months Is Nothing OrElse Not _NumberPlaysLast3Months.Equals(value) Then
                    _NumberPlaysLast3Months = value
                    NotifyPropertyChanged("NumberPlaysLast3Months")
                End If

            End Set
        End Property

#End Region

#Region "NumberPlaysTotal"

        Private _NumberPlaysTotal As NumberPlaysPeriod

        ''' <summary>
        ''' NumberPlaysTotal
        ''' </summary>
        ''' <returns></returns>
        Public Property NumberPlaysTotal As NumberPlaysPeriod
            Get
                Return _NumberPlaysTotal
            End Get
            Set(value As NumberPlaysPeriod)
                ' Same reference-type rule as above: a Nothing field always notifies, otherwise
                ' NumberPlaysPeriod.Equals decides.
                If _NumberPlaysTotal Is Nothing OrElse Not _NumberPlaysTotal.Equals(value) Then
                    _NumberPlaysTotal = value
                    NotifyPropertyChanged("NumberPlaysTotal")
                End If

            End Set
        End Property

#End Region

#Region "SmartInfo"

#Region "SmartInfo As SmartInfoItem"

        ''' <summary>
        ''' The type is qualified through MyriadDatabaseCore6 because inside this class the bare
        ''' name SmartInfo refers to this property.
        ''' </summary>
        Private _SmartInfo As MyriadDatabaseCore6.SmartInfo.SmartInfoItem
        Public Property SmartInfo As MyriadDatabaseCore6.SmartInfo.SmartInfoItem
            Get
                Return _SmartInfo
            End Get
            Set(value As MyriadDatabaseCore6.SmartInfo.SmartInfoItem)
                If _SmartInfo Is Nothing OrElse Not _SmartInfo.Equals(value) Then
                    _SmartInfo = value
                    NotifyPropertyChanged("SmartInfo")
                End If
            End Set
        End Property

#End Region

#End Region

#End Region

#Region "Constructors"

        ''' <summary>
        ''' Leaves every view model, period and SmartInfo as Nothing and both information levels at
        ''' zero.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub

        ''' <summary>
        ''' Assigns through the property, so the notification rule runs. During construction no
        ''' handler can be attached yet, so the event has no listener.
        ''' </summary>
        Public Sub New(itemVm As MediaItemViewModel)
            Me.New
            MediaItemViewModel = itemVm
        End Sub

#End Region

    End Class

#End Region

#End Region


End Namespace
