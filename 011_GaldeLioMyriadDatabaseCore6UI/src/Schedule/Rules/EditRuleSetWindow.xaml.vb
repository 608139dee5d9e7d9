' Code-behind for a WPF dialog that edits a schedule rule set. Assigning RuleSet sets the
' inherit/override radio buttons from the set's flag and points five separation-rule properties at
' the matching rules in the set's Rules collection, adding the two adjacent-day rules to the
' collection when they are absent. Each separation property creates a default rule with its own
' rule number on first read, so readers never get Nothing. The OK handler copies the radio choice
' back into the rule set and sets DialogResult to True, while Cancel only notifies the window
' watcher. The RuleSet setter uses controls created by InitializeComponent, which both
' constructors call first.
Imports System.Windows
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Rules
Imports Telerik.Windows.Controls

Namespace Schedule.Rules

    Public Class EditRuleSetWindow
        Implements System.ComponentModel.INotifyPropertyChanged

#Region "Property Changed event notification"
        Public Event PropertyChanged(sender As Object, pe As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        ''' <summary>
        ''' Property names are passed as string literals, so renaming a property also means changing
        ''' the string passed here.
        ''' </summary>
        Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
            RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(propName))
        End Sub
#End Region

#Region "PROPERTIES"

        ''' <summary>
        ''' Rule type being edited
        ''' </summary>
        Public Enum RuleTypeEnum
            StationDefaults
            CategoryDefaults
            ClockCategory
        End Enum

        ''' <summary>
        ''' Created along with the window and told in each button handler whether the user chose OK
        ''' or Cancel.
        ''' </summary>
        Private ReadOnly _WindowWatcher = New WindowWatcher(Me)
        ''' <summary>
        ''' Set only by the public constructor; the database and station id are kept for the life of
        ''' the window.
        ''' </summary>
        Dim _MyriadDatabaseBasic As MyriadDatabaseBase
        Dim _Stationid As Integer
        Private _RuleType As RuleTypeEnum = RuleTypeEnum.StationDefaults
        ''' <summary>
        ''' Rule type being edited
        ''' </summary>
        Public Property RuleType As RuleTypeEnum
            Get
                Return _RuleType
            End Get

            Set(value As RuleTypeEnum)
                ' PropertyChanged is raised only when the value actually changes.
                If Not _RuleType.Equals(value) Then
                    _RuleType = value
                    NotifyPropertyChanged("RuleType")
                End If
            End Set
        End Property

        Private _RuleSet As GaldeLio.MyriadDatabaseCore6.Schedule.Rules.RuleSet
        Public Property RuleSet As GaldeLio.MyriadDatabaseCore6.Schedule.Rules.RuleSet
            Get
                Return _RuleSet
            End Get

            Set(value As GaldeLio.MyriadDatabaseCore6.Schedule.Rules.RuleSet)
                ' Any assignment while no set is held goes through, even of Nothing. Once a set is
                ' held, assigning an equal set does nothing, so the controls and rule properties
                ' are not reset.
                If _RuleSet Is Nothing OrElse Not _RuleSet.Equals(value) Then
                    _RuleSet = value
                    If Not _RuleSet Is Nothing Then
                        ' Exactly one of the two radio buttons is checked to mirror the flag; the
                        ' OK handler reads OverrideRulesRadioButton back into this flag.
                        If _RuleSet.OverrideDefaultRules Then
                            OverrideRulesRadioButton.IsChecked = True
                        Else
                            InheritRulesRadioButton.IsChecked = True
                        End If
                        Try
                            ' FirstOrDefault gives Nothing when no rule has the number, and the
                            ' property's next read then creates a new default rule that is not in
                            ' the set. Each matched RuleBase is converted to SeparationRule on
                            ' assignment; an exception on any of these three lines skips the rest
                            ' and is swallowed.
                            SongTitleSeparation = _RuleSet.Rules.Where(Function(r As RuleBase) r.RuleNumber = RuleBase.RuleNumberEnum.TrackTitleSeparationDays).FirstOrDefault
                            SongArtistSeparation = _RuleSet.Rules.Where(Function(r As RuleBase) r.RuleNumber = RuleBase.RuleNumberEnum.TrackArtistSeparationDays).FirstOrDefault
                            LinkSeparation = _RuleSet.Rules.Where(Function(r As RuleBase) r.RuleNumber = RuleBase.RuleNumberEnum.LinkSeparationDays).FirstOrDefault
                        Catch ex As Exception

                        End Try
                        Try
                            ' Adjacent days.
                            Dim rule As RuleBase = _RuleSet.Rules.Where(Function(r As RuleBase) r.RuleNumber = RuleBase.RuleNumberEnum.TrackTitleSeparationDaysAdjacent).FirstOrDefault
                            If rule IsNot Nothing Then
                                SongTitleAdjacentDaySeparation = rule
                            Else
                                ' The getter returns the existing instance or a new rule numbered
                                ' TrackTitleSeparationDaysAdjacent, and that same instance is
                                ' added to the set. Edits made through the property therefore land
                                ' in the set.
                                _RuleSet.Rules.Add(SongTitleAdjacentDaySeparation)
                            End If
                            rule = _RuleSet.Rules.Where(Function(r As RuleBase) r.RuleNumber = RuleBase.RuleNumberEnum.TrackArtistSeparationDaysAdjacent).FirstOrDefault
                            If rule IsNot Nothing Then
                                SongArtistAdjacentDaySeparation = rule
                            Else
                                ' Same as the title case: the instance returned by the property is
                                ' added, so it and the set's entry are one object.
                                _RuleSet.Rules.Add(SongArtistAdjacentDaySeparation)
                            End If
                        Catch ex As Exception

                        End Try
                    End If
                    ' Raised even when the new value is Nothing.
                    NotifyPropertyChanged("RuleSet")
                End If
            End Set
        End Property

        Private _SchedulePlusFeaturesEnabled As Boolean
        ''' <summary>
        ''' True if features marked enabled for the schedule plus module.
        ''' </summary>
        Public Property SchedulePlusFeaturesEnabled As Boolean
            Get
                Return _SchedulePlusFeaturesEnabled
            End Get
            Set(value As Boolean)
                ' PropertyChanged is raised only on a real change.
                If Not _SchedulePlusFeaturesEnabled.Equals(value) Then
                    _SchedulePlusFeaturesEnabled = value
                    NotifyPropertyChanged("SchedulePlusFeaturesEnabled")
                End If
            End Set
        End Property

        Private _AdvancedRulesEditorMode As Boolean
        ''' <summary>
        ''' True if complex track separation rules should be shown. If false, the simple mode is used.
        ''' </summary>
        Public Property AdvancedRulesEditorMode As Boolean
            Get
                Return _AdvancedRulesEditorMode
            End Get
            Set(value As Boolean)
                ' PropertyChanged is raised only on a real change.
                If Not _AdvancedRulesEditorMode.Equals(value) Then
                    _AdvancedRulesEditorMode = value
                    NotifyPropertyChanged("AdvancedRulesEditorMode")
                End If
            End Set
        End Property

        Private _SongTitleSeparation As GaldeLio.MyriadDatabaseCore6.Schedule.Rules.SeparationRule
        ''' <summary>
        ''' Song title separation
        ''' </summary>
        Public Property SongTitleSeparation As GaldeLio.MyriadDatabaseCore6.Schedule.Rules.SeparationRule
            Get
                ' Created on first read with TrackTitleSeparationDays, and after the setter has
                ' stored Nothing, so the property never returns Nothing.
                If _SongTitleSeparation Is Nothing Then
                    _SongTitleSeparation = New SeparationRule(RuleBase.RuleNumberEnum.TrackTitleSeparationDays)
                End If
                Return _SongTitleSeparation
            End Get

            Set(value As GaldeLio.MyriadDatabaseCore6.Schedule.Rules.SeparationRule)
                ' A held rule is replaced only when Equals reports a different value; assigning
                ' Nothing clears the field so the next read makes a fresh rule.
                If _SongTitleSeparation Is Nothing OrElse Not _SongTitleSeparation.Equals(value) Then
                    _SongTitleSeparation = value
                    NotifyPropertyChanged("SongTitleSeparation")
                End If
            End Set
        End Property

        Private _SongArtistSeparation As GaldeLio.MyriadDatabaseCore6.Schedule.Rules.SeparationRule
        ''' <summary>
        ''' Song artist separation
        ''' </summary>
        Public Property SongArtistSeparation As GaldeLio.MyriadDatabaseCore6.Schedule.Rules.SeparationRule
            Get
                If _SongArtistSeparation Is Nothing Then
                    ' Created on first read, and after Nothing was stored, with the artist day
                    ' rule number.
                    _SongArtistSeparation = New SeparationRule(RuleBase.RuleNumberEnum.TrackArtistSeparationDays)
                End If
                Return _SongArtistSeparation
            End Get

            Set(value As GaldeLio.MyriadDatabaseCore6.Schedule.Rules.SeparationRule)
                If _SongArtistSeparation Is Nothing OrElse Not _SongArtistSeparation.Equals(value) Then
                    _SongArtistSeparation = value
                    NotifyPropertyChanged("SongArtistSeparation")
                End If
            End Set
        End Property

        Private _LinkSeparation As GaldeLio.MyriadDatabaseCore6.Schedule.Rules.SeparationRule
        ''' <summary>
        ''' Link separation
        ''' </summary>
        Public Property LinkSeparation As GaldeLio.MyriadDatabaseCore6.Schedule.Rules.SeparationRule
            Get
                If _LinkSeparation Is Nothing Then
                    ' Created on first read, and after Nothing was stored, with the link rule
                    ' number.
                    _LinkSeparation = New SeparationRule(RuleBase.RuleNumberEnum.LinkSeparationDays)
                End If
                Return _LinkSeparation
            End Get

            Set(value As GaldeLio.MyriadDatabaseCore6.Schedule.Rules.SeparationRule)
                If _LinkSeparation Is Nothing OrElse Not _LinkSeparation.Equals(value) Then
                    _LinkSeparation = value
                    NotifyPropertyChanged("LinkSeparation")
                End If
            End Set
        End Property

        Private _SongTitleAdjacentDaySeparation As GaldeLio.MyriadDatabaseCore6.Schedule.Rules.SeparationRule
        ''' <summary>
        ''' Song title separation for adjacent days
        ''' </summary>
        Public Property SongTitleAdjacentDaySeparation As GaldeLio.MyriadDatabaseCore6.Schedule.Rules.SeparationRule
            Get
                If _SongTitleAdjacentDaySeparation Is Nothing Then
                    ' This instance is added to the rule set by the RuleSet setter when the set
                    ' has no adjacent title rule.
                    _SongTitleAdjacentDaySeparation = New SeparationRule(RuleBase.RuleNumberEnum.TrackTitleSeparationDaysAdjacent)
                End If
                Return _SongTitleAdjacentDaySeparation
            End Get

            Set(value As GaldeLio.MyriadDatabaseCore6.Schedule.Rules.SeparationRule)
                If _SongTitleAdjacentDaySeparation Is Nothing OrElse Not _SongTitleAdjacentDaySeparation.Equals(value) Then
                    _SongTitleAdjacentDaySeparation = value
                    NotifyPropertyChanged("SongTitleAdjacentDaySeparation")
                End If
            End Set
        End Property

        Private _SongArtistAdjacentDaySeparation As GaldeLio.MyriadDatabaseCore6.Schedule.Rules.SeparationRule
        ''' <summary>
        ''' Song artist separation for adjacent days
        ''' </summary>
        Public Property SongArtistAdjacentDaySeparation As GaldeLio.MyriadDatabaseCore6.Schedule.Rules.SeparationRule
            Get
                If _SongArtistAdjacentDaySeparation Is Nothing Then
                    ' This instance is added to the rule set by the RuleSet setter when the set
                    ' has no adjacent artist rule.
                    _SongArtistAdjacentDaySeparation = New SeparationRule(RuleBase.RuleNumberEnum.TrackArtistSeparationDaysAdjacent)
                End If
                Return _SongArtistAdjacentDaySeparation
            End Get

            Set(value As GaldeLio.MyriadDatabaseCore6.Schedule.Rules.SeparationRule)
                If _SongArtistAdjacentDaySeparation Is Nothing OrElse Not _SongArtistAdjacentDaySeparation.Equals(value) Then
                    _SongArtistAdjacentDaySeparation = value
                    NotifyPropertyChanged("SongArtistAdjacentDaySeparation")
                End If
            End Set
        End Property

#End Region

#Region "FUNCTION"

        Private Sub OkButton_Click(sender As Object, e As RoutedEventArgs) Handles OkButton.Click
            ' Only the override flag is copied here. The separation rules are either the set's own
            ' objects or were added to the set, so changes to them need no copy.
            If Not _RuleSet Is Nothing Then
                _RuleSet.OverrideDefaultRules = OverrideRulesRadioButton.IsChecked.Value
            End If
            _WindowWatcher.UserClickedOk()
            ' Setting DialogResult closes a window opened with ShowDialog and makes that call
            ' return True.
            Me.DialogResult = True
        End Sub

        Private Sub CancelButton_Click(sender As Object, e As RoutedEventArgs) Handles CancelButton.Click
            ' OverrideDefaultRules is not written back and DialogResult is not set in this
            ' handler.
            _WindowWatcher.UserClickedCancel()
        End Sub

        ''' <summary>
        ''' Enables detection of light/dark mode. 
        ''' </summary>
        Protected Overrides Sub OnSourceInitialized(e As EventArgs)
            ' The base call runs first so the window has its native handle before the background
            ' hook is attached; the hook is applied only under a dark theme.
            MyBase.OnSourceInitialized(e)
            If GaldeLio.Common6.UI.TelerikMethods.Current.IsDarkTheme Then
                Common6.UI.BackgroundColourManager.HookWindowForBackground(Me)
            End If
        End Sub


#End Region

        ''' <summary>
        ''' The type of item this ruleset is/will be attached to
        ''' </summary>
        ''' <returns></returns>
        Public Property ItemType As GaldeLio.MyriadCore6.MyriadItemTypes
            Get
                Return _ItemType
            End Get
            Set(value As GaldeLio.MyriadCore6.MyriadItemTypes)
                Try
                    ' PropertyChanged is raised only when the item type changes; any exception
                    ' here is swallowed.
                    If Not _ItemType.Equals(value) Then
                        _ItemType = value
                        NotifyPropertyChanged("ItemType")
                    End If
                Catch ex As Exception

                End Try
            End Set
        End Property
        Private _ItemType As GaldeLio.MyriadCore6.MyriadItemTypes

#Region "CONSTRUCTION"

        ''' <summary>
        ''' Private, so callers must supply the database, station, item type and rule type; this
        ''' only builds the controls.
        ''' </summary>
        Private Sub New()
            InitializeComponent()
        End Sub

        Public Sub New(database As MyriadDatabaseBase, ByVal stationId As Integer, ByVal itemType As MyriadItemTypes, ByVal ruleType As RuleTypeEnum)
            InitializeComponent()
            ' Assigned after InitializeComponent. ItemType and RuleType go through their
            ' properties, so PropertyChanged is raised only when they differ from the defaults;
            ' passing StationDefaults as ruleType raises nothing.
            _MyriadDatabaseBasic = database
            _Stationid = stationId
            Me.ItemType = itemType
            Me.RuleType = ruleType
        End Sub

#End Region

    End Class

End Namespace
