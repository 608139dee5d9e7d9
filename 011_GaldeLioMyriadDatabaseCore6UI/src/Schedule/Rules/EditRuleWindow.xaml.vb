' Edits one schedule rule in a WPF dialog and, when the rule browser is shown, lets the user pick
' a new rule from a grouped list. Assigning Rule drives everything else: it sets the title, the
' SchedulePlus flag, and either SeparationRule or HourProtectionRule, whose setters recompute the
' visibility flags and load the hour sliders. The sliders are the working copy of the protected
' hours while the dialog is open. Only OkButton_Click writes them back into the rule's settings,
' after checking SchedulePlus availability and, for some rule numbers, that there are exactly two
' primary ranges.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Data
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.UI.My.Resources
Imports DatabaseSchedule = GaldeLio.MyriadDatabaseCore6.Schedule
Imports DatabaseRules = GaldeLio.MyriadDatabaseCore6.Schedule.Rules
Imports RuleNumberEnum = GaldeLio.MyriadDatabaseCore6.Schedule.Rules.RuleBase.RuleNumberEnum


Namespace Schedule.Rules
''' <summary>
''' Dialog class; it raises PropertyChanged itself so its XAML bindings follow each flag and rule
''' change while the window is open.
''' </summary>
Public Class EditRuleWindow
    Implements INotifyPropertyChanged

    'Implements INotifyPropertyChanged - this implementation is required for binding to update on the window in realtime
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Raises the event with no comparison of its own; each setter below skips the call when the
    ''' value is unchanged.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    ''' <summary>
    ''' Created with the window when fields are initialised; the OK and Cancel handlers report the
    ''' user's choice to it.
    ''' </summary>
    Private ReadOnly _WindowWatcher = New WindowWatcher(Me)

    Private _Rule As DatabaseRules.RuleBase
    ''' <summary>
    ''' Central entry point: assigning a rule reconfigures the whole dialog, and the constructor and
    ''' the rule browser's selection handler both go through here.
    ''' </summary>
    Public Property Rule As DatabaseRules.RuleBase
        Get
            Return _Rule
        End Get
        Set(value As DatabaseRules.RuleBase)
            ' When no rule is held yet, the body runs even if value is also Nothing, so clearing
            ' an empty dialog still resets the title and flags.
            If _Rule Is Nothing OrElse Not _Rule.Equals(value) Then
                _Rule = value
                ' A null rule gives an empty name in the title instead of failing.
                Me.Title = String.Format(RuleResources.EditRuleValueColonText, If(value?.RuleName, ""))

                'IsSchedulePlusRule
                If _Rule Is Nothing Then
                    IsSchedulePlusRule = False
                Else
                    IsSchedulePlusRule = _Rule.IsSchedulePlusRule
                End If


                ''
                'Specific handling depending on the type of rule
                ''
                Select Case _Rule?.RuleNumber
                    ' Rule numbers in this list are edited as separation rules; _Rule is handed to
                    ' the SeparationRule property, which expects that rule type.
                    Case CType(70011, RuleNumberEnum) To CType(70014, RuleNumberEnum), CType(70016, RuleNumberEnum),
                         CType(70211, RuleNumberEnum) To CType(70214, RuleNumberEnum), CType(70216, RuleNumberEnum),
                         CType(70611, RuleNumberEnum) To CType(70614, RuleNumberEnum), CType(70616, RuleNumberEnum),
                         CType(70311, RuleNumberEnum) To CType(70314, RuleNumberEnum), CType(70316, RuleNumberEnum),
                         CType(70411, RuleNumberEnum) To CType(70414, RuleNumberEnum), CType(70416, RuleNumberEnum),
                         CType(30011, RuleNumberEnum) To CType(30014, RuleNumberEnum), CType(30016, RuleNumberEnum)
                        ' SeparationRule is set before HourProtectionRule is cleared; the second
                        ' setter runs even when its field is already Nothing, so IsSeparationRule
                        ' and IsHourProtectionRule end up matching both fields.
                        SeparationRule = _Rule
                        HourProtectionRule = Nothing
                        Select Case _Rule.RuleNumber
                            Case CType(30012, RuleNumberEnum),
                                 CType(70012, RuleNumberEnum),
                                 CType(70212, RuleNumberEnum),
                                 CType(70312, RuleNumberEnum),
                                 CType(70412, RuleNumberEnum),
                                 CType(70612, RuleNumberEnum)
                                HasEarlierLaterDay = True
                                HasNearestPlays = False
                                ' Normalises the rule's own settings as soon as it is loaded, so
                                ' the day range starts at 1 or later and ends no earlier than it
                                ' starts. For example, start 0 and end 0 become 1 and 1; start 3
                                ' and end 2 become 3 and 3.
                                If SeparationRule.Settings.StartNumberOfDays <= 0 Then SeparationRule.Settings.StartNumberOfDays = 1
                                If SeparationRule.Settings.EndNumberOfDays < SeparationRule.Settings.StartNumberOfDays Then SeparationRule.Settings.EndNumberOfDays = SeparationRule.Settings.StartNumberOfDays

                            ' These numbers show the nearest-plays option instead of the
                            ' earlier/later-day option; no settings are adjusted for them.
                            Case CType(30016, RuleNumberEnum),
                                 CType(70016, RuleNumberEnum),
                                 CType(70216, RuleNumberEnum),
                                 CType(70316, RuleNumberEnum),
                                 CType(70416, RuleNumberEnum),
                                 CType(70616, RuleNumberEnum)
                                Me.HasEarlierLaterDay = False
                                Me.HasNearestPlays = True
                            Case Else
                                Me.HasEarlierLaterDay = False
                                Me.HasNearestPlays = False
                        End Select
                    ' Rule numbers in this list are edited as hour protection rules, which also
                    ' loads the hour sliders through the HourProtectionRule setter.
                    Case CType(70021, RuleNumberEnum) To CType(70024, RuleNumberEnum), CType(70026, RuleNumberEnum) To CType(70029, RuleNumberEnum),
                         CType(70221, RuleNumberEnum) To CType(70224, RuleNumberEnum), CType(70226, RuleNumberEnum) To CType(70229, RuleNumberEnum),
                         CType(70621, RuleNumberEnum) To CType(70624, RuleNumberEnum), CType(70626, RuleNumberEnum) To CType(70629, RuleNumberEnum),
                         CType(70321, RuleNumberEnum) To CType(70324, RuleNumberEnum), CType(70326, RuleNumberEnum) To CType(70329, RuleNumberEnum),
                         CType(70421, RuleNumberEnum) To CType(70424, RuleNumberEnum), CType(70426, RuleNumberEnum) To CType(70429, RuleNumberEnum),
                         CType(30021, RuleNumberEnum) To CType(30024, RuleNumberEnum), CType(30026, RuleNumberEnum)
                        ' Clearing SeparationRule first means the flags are recomputed again when
                        ' HourProtectionRule is assigned, ending with IsHourProtectionRule True
                        ' and IsSeparationRule False.
                        SeparationRule = Nothing
                        HourProtectionRule = _Rule
                        Select Case _Rule.RuleNumber
                            Case CType(30022, RuleNumberEnum),
                                 CType(70022, RuleNumberEnum),
                                 CType(70222, RuleNumberEnum),
                                 CType(70322, RuleNumberEnum),
                                 CType(70422, RuleNumberEnum),
                                 CType(70622, RuleNumberEnum)
                                HasEarlierLaterDay = True
                                HasNearestPlays = False
                                ' Applies the same day-range normalisation as the separation case,
                                ' to the hour protection rule's settings.
                                If HourProtectionRule.Settings.StartNumberOfDays <= 0 Then HourProtectionRule.Settings.StartNumberOfDays = 1
                                If HourProtectionRule.Settings.EndNumberOfDays < HourProtectionRule.Settings.StartNumberOfDays Then HourProtectionRule.Settings.EndNumberOfDays = HourProtectionRule.Settings.StartNumberOfDays
                            Case CType(30026, RuleNumberEnum),
                                 CType(70026, RuleNumberEnum),
                                 CType(70226, RuleNumberEnum),
                                 CType(70326, RuleNumberEnum),
                                 CType(70426, RuleNumberEnum),
                                 CType(70626, RuleNumberEnum)
                                Me.HasEarlierLaterDay = False
                                Me.HasNearestPlays = True
                            Case Else
                                Me.HasEarlierLaterDay = False
                                Me.HasNearestPlays = False
                        End Select
                    ' Any other rule number, including a null rule, drops both typed views and
                    ' hides both option groups. HasEarlierLaterDay and HasNearestPlays keep their
                    ' previous values here.
                    Case Else
                        SeparationRule = Nothing
                        HourProtectionRule = Nothing
                        IsSeparationRule = False
                        IsHourProtectionRule = False
                End Select
                ' Raised last, so bindings on Rule see the typed views and flags already updated.
                NotifyPropertyChanged(NameOf(Rule))
            End If
        End Set
    End Property

    Private _IsSchedulePlusRule As Boolean
    Public Property IsSchedulePlusRule As Boolean
        Get
            Return _IsSchedulePlusRule
        End Get
        Set(value As Boolean)
            If Not _IsSchedulePlusRule.Equals(value) Then
                _IsSchedulePlusRule = value
                NotifyPropertyChanged(NameOf(IsSchedulePlusRule))
            End If
        End Set
    End Property

    Private _IsHourProtectionRule As Boolean
    Public Property IsHourProtectionRule As Boolean
        Get
            Return _IsHourProtectionRule
        End Get
        Set(value As Boolean)
            If Not _IsHourProtectionRule.Equals(value) Then
                _IsHourProtectionRule = value
                NotifyPropertyChanged(NameOf(IsHourProtectionRule))
            End If
        End Set
    End Property

    Private _IsSeparationRule As Boolean
    Public Property IsSeparationRule As Boolean
        Get
            Return _IsSeparationRule
        End Get
        Set(value As Boolean)
            If Not _IsSeparationRule.Equals(value) Then
                _IsSeparationRule = value
                NotifyPropertyChanged(NameOf(IsSeparationRule))
            End If
        End Set
    End Property

    Private _HasEarlierLaterDay As Boolean
    Public Property HasEarlierLaterDay As Boolean
        Get
            Return _HasEarlierLaterDay
        End Get
        Set(value As Boolean)
            If Not _HasEarlierLaterDay.Equals(value) Then
                _HasEarlierLaterDay = value
                NotifyPropertyChanged(NameOf(HasEarlierLaterDay))
            End If
        End Set
    End Property

    Private _HasNearestPlays As Boolean
    Public Property HasNearestPlays As Boolean
        Get
            Return _HasNearestPlays
        End Get
        Set(value As Boolean)
            If Not _HasNearestPlays.Equals(value) Then
                _HasNearestPlays = value
                NotifyPropertyChanged(NameOf(HasNearestPlays))
            End If
        End Set
    End Property


    Private _SeparationRule As DatabaseRules.SeparationRule
    ''' <summary>
    ''' Typed view of Rule when it is a separation rule; Nothing otherwise.
    ''' </summary>
    Public Property SeparationRule As DatabaseRules.SeparationRule
        Get
            Return _SeparationRule
        End Get
        Set(value As DatabaseRules.SeparationRule)
            If _SeparationRule Is Nothing OrElse Not _SeparationRule.Equals(value) Then
                _SeparationRule = value
                NotifyPropertyChanged(NameOf(SeparationRule))

                ' Both flags are recomputed from both backing fields, so the result does not
                ' depend on which of the two typed properties was set last.
                IsSeparationRule = _SeparationRule IsNot Nothing
                'Unhide the hour protection options
                IsHourProtectionRule = _HourProtectionRule IsNot Nothing
            End If
        End Set
    End Property

    Private _HourProtectionRule As DatabaseRules.HourProtectionRule
    ''' <summary>
    ''' Typed view of Rule when it is an hour protection rule. Setting it loads the sliders from the
    ''' rule's stored hours.
    ''' </summary>
    Public Property HourProtectionRule As DatabaseRules.HourProtectionRule
        Get
            Return _HourProtectionRule
        End Get
        Set(value As DatabaseRules.HourProtectionRule)
            If _HourProtectionRule Is Nothing OrElse Not _HourProtectionRule.Equals(value) Then
                _HourProtectionRule = value
                NotifyPropertyChanged(NameOf(HourProtectionRule))

                IsSeparationRule = _SeparationRule IsNot Nothing
                'Unhide the hour protection options
                IsHourProtectionRule = _HourProtectionRule IsNot Nothing

                'Set the hour protection ranges on the slider
                If _HourProtectionRule IsNot Nothing Then
                    ' Existing thumbs are discarded so that switching rules never leaves ranges
                    ' from the previous rule on the primary slider.
                    Me.PrimaryHourProtectionSlider.Thumbs.Clear()
                    Dim protectedHoursList As List(Of (Integer, Integer)) = _HourProtectionRule.Settings.GetPrimaryHoursInRanges()
                    For Each tuple In protectedHoursList
                        ' Stored ranges use an inclusive last hour, while a slider thumb ends one
                        ' hour later. For example, the range (6, 9) becomes a thumb from 6 to 10;
                        ' OkButton_Click subtracts the 1 again.
                        Dim thumb = New Telerik.Windows.Controls.RangeSliderThumb With {
                            .RangeStart = tuple.Item1,
                            .RangeEnd = tuple.Item2 + 1
                        }
                        Me.PrimaryHourProtectionSlider.Thumbs.Add(thumb)
                    Next

                    ' The secondary slider is only cleared and reloaded for rules with secondary
                    ' hours; otherwise its thumbs are left as they were.
                    If _HourProtectionRule.HasSecondaryHours Then
                        Me.SecondaryHourProtectionSlider.Thumbs.Clear()
                        Dim secondaryHoursList As List(Of (Integer, Integer)) = _HourProtectionRule.Settings.GetSecondaryHoursInRanges()
                        For Each tuple In secondaryHoursList
                            Dim thumb = New Telerik.Windows.Controls.RangeSliderThumb With {
                            .RangeStart = tuple.Item1,
                            .RangeEnd = tuple.Item2 + 1
                        }
                            Me.SecondaryHourProtectionSlider.Thumbs.Add(thumb)
                        Next
                    End If

                End If
            End If
        End Set
    End Property

#Region "Public Constructors"
    'Private because parameterless constructor is disallowed
    Private Sub New()

        ' Used only to satisfy the designer; callers must use the constructor that supplies the
        ' item type and rule.
        Me.InitializeComponent()
    End Sub

    ''' <summary>
    ''' Builds the dialog for one item type. The rule may be Nothing when the user picks a rule from
    ''' the browser instead.
    ''' </summary>
    Public Sub New(ByVal itemType As MyriadItemTypes, rule As DatabaseRules.RuleBase, ByVal schedulePlusEnabled As Boolean, ByVal showRuleBrowser As Boolean)
        Me.InitializeComponent()

        Call HelperWPF.RemoveWindowControlBoxes(Me)

        ' SchedulePlusFeaturesEnabled and ItemType must be set before PopulateRules, which reads
        ' both to build the list.
        SchedulePlusFeaturesEnabled = schedulePlusEnabled
        Me.ItemType = itemType 'Me just so it talks to the class property ItemType not the constructor parameter itemType
        ' Must follow InitializeComponent, because assigning an hour protection rule fills the
        ' slider controls.
        Me.Rule = rule

        ShowRuleBrowser = showRuleBrowser
        ' Wider minimum when the browser list is shown beside the editor: 1300 instead of 850.
        Me.MinWidth = If(ShowRuleBrowser, 1300, 850)

        If showRuleBrowser Then
            Me.PopulateRules()
        End If
    End Sub
#End Region

    Protected Overrides Sub OnSourceInitialized(e As EventArgs)
        ' In the dark theme, the window is hooked for its background colour once its native handle
        ' exists, which is why this happens here and not in the constructor.
        If TelerikMethods.Current.IsDarkTheme = True Then Call BackgroundColourManager.HookWindowForBackground(Me)
    End Sub

    ''' <summary>
    ''' Defaults to True, so SchedulePlus-only rules are hidden unless the feature is enabled or the
    ''' user turns the filter off.
    ''' </summary>
    Private _OnlyShowAvailableRules As Boolean = True
    Public Property OnlyShowAvailableRules As Boolean
        Get
            Return _OnlyShowAvailableRules
        End Get
        Set(value As Boolean)
            If Not _OnlyShowAvailableRules.Equals(value) Then
                _OnlyShowAvailableRules = value
                ' The list is rebuilt before the change is announced, so anything bound to the
                ' checkbox sees the new list.
                PopulateRules()
                NotifyPropertyChanged(NameOf(OnlyShowAvailableRules))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Fetches the rules for the current item type and applies the SchedulePlus filter, then
    ''' assigns AvailableRules, which rebuilds the grouped view.
    ''' </summary>
    Private Sub PopulateRules()
        Dim getAvailableRules As List(Of DatabaseRules.AvailableRuleItem) = DatabaseRules.AvailableRules.GetAvailableRules(Me.ItemType, SchedulePlusFeaturesEnabled)

        ' The full list is used when the feature is enabled or the filter is off; otherwise rules
        ' flagged IsSchedulePlusRule are removed.
        If Me.SchedulePlusFeaturesEnabled OrElse Me.OnlyShowAvailableRules = False Then
            Me.AvailableRules = getAvailableRules
            Return 'Nothing more to do here!
        Else
            Me.AvailableRules = getAvailableRules.Where(Function(item As DatabaseRules.AvailableRuleItem) Not item.IsSchedulePlusRule).ToList()
        End If


    End Sub


    Private _AvailableRules As List(Of DatabaseRules.AvailableRuleItem)
    Public Property AvailableRules As List(Of DatabaseRules.AvailableRuleItem)
        Get
            Return _AvailableRules
        End Get
        Set(value As List(Of DatabaseRules.AvailableRuleItem))
            ' Each new list builds a fresh CollectionViewSource. A null list clears the grouped
            ' view.
            If _AvailableRules Is Nothing OrElse Not _AvailableRules.Equals(value) Then
                _AvailableRules = value
                NotifyPropertyChanged(NameOf(AvailableRules))
                If _AvailableRules IsNot Nothing Then
                    'Create sorted collection for view to bind to - creates a version that is grouped
                    Dim sorted = New CollectionViewSource()
                    ' Items are grouped by their CategoryDescription property; no sort is added,
                    ' so items keep the list's order within each group.
                    sorted.GroupDescriptions.Add(New PropertyGroupDescription("CategoryDescription"))
                    ' The view is given its own copy of the list, so later changes to the passed
                    ' list do not alter what is displayed.
                    sorted.Source = value.ToList()
                    SortedAvailableRules = sorted
                Else
                    SortedAvailableRules = Nothing
                End If
            End If
        End Set
    End Property

    Private _SortedAvailableRules As CollectionViewSource
    Public Property SortedAvailableRules As CollectionViewSource
        Get
            Return _SortedAvailableRules
        End Get
        Set(value As CollectionViewSource)
            If _SortedAvailableRules Is Nothing OrElse Not _SortedAvailableRules.Equals(value) Then
                _SortedAvailableRules = value
                NotifyPropertyChanged(NameOf(SortedAvailableRules))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Turns a browser selection into a fresh rule instance from storage, so editing never touches
    ''' the listed item itself.
    ''' </summary>
    Private Sub AvailableRulesRadListBox_SelectionChanged(sender As Object, e As EventArgs) Handles AvailableRulesRadListBox.SelectionChanged
        Dim selectedItem As Object = Me.AvailableRulesRadListBox.SelectedItem
        If TypeOf selectedItem IsNot DatabaseRules.AvailableRuleItem Then
            ' Any selection that is not a rule item, including no selection, clears the rule and
            ' hides both option groups.
            Me.Rule = Nothing
        Else
            Dim selectedItemCast As DatabaseRules.AvailableRuleItem = CType(selectedItem, DatabaseRules.AvailableRuleItem)
            Dim getNewRule As DatabaseRules.RuleBase = DatabaseSchedule.Storage.GetNewRule(selectedItemCast.RuleNumber)

            If getNewRule IsNot Nothing Then
                ' The Rule setter below overwrites this flag with the new rule's own
                ' IsSchedulePlusRule, so that value is the one left in place. If storage returns
                ' Nothing, the previous rule stays selected.
                Me.IsSchedulePlusRule = selectedItemCast.IsSchedulePlusRule 'sets IsSchedulePlusRule state BEFORE setting the rule
                Me.Rule = getNewRule

                selectedItemCast = Nothing
            End If
        End If
    End Sub

    Private _SchedulePlusFeaturesEnabled As Boolean
    ''' <summary>
    ''' Fixed by the constructor; it decides both the browser filter and whether OK accepts
    ''' SchedulePlus rules.
    ''' </summary>
    Public Property SchedulePlusFeaturesEnabled As Boolean
        Get
            Return _SchedulePlusFeaturesEnabled
        End Get
        Private Set(value As Boolean)
            If Not _SchedulePlusFeaturesEnabled.Equals(value) Then
                _SchedulePlusFeaturesEnabled = value
                NotifyPropertyChanged(NameOf(SchedulePlusFeaturesEnabled))
            End If
        End Set
    End Property

    Private _ShowRuleBrowser As Boolean
    Public Property ShowRuleBrowser As Boolean
        Get
            Return _ShowRuleBrowser
        End Get
        Private Set(value As Boolean)
            If Not _ShowRuleBrowser.Equals(value) Then
                _ShowRuleBrowser = value
                NotifyPropertyChanged(NameOf(ShowRuleBrowser))
            End If
        End Set
    End Property

    Private Sub OkButton_Click(sender As Object, e As RoutedEventArgs) Handles OkButton.Click

        ' Checked first, so a SchedulePlus rule on a station without the feature is refused before
        ' any settings are changed.
        If Me.IsSchedulePlusRule AndAlso Not Me.SchedulePlusFeaturesEnabled Then
            MessageBox.Show(DatabaseResources.ThisRuleOnlyAvailableForStationsThatHaveScheduleProFeatureEnabledText, ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
            Return
        End If

        If HourProtectionRule IsNot Nothing Then

            'Set the primary protected hours
            Dim hours As New List(Of Integer)
            ' Expands each thumb into whole hours. A thumb from 6 to 10 gives endRange 9 and adds
            ' 6, 7, 8 and 9. Thumbs are read in the slider's order.
            For Each r As Telerik.Windows.Controls.RangeSliderThumb In Me.PrimaryHourProtectionSlider.Thumbs
                Dim startRange As Double = r.RangeStart
                Dim endRange As Double = r.RangeEnd - 1
                Dim current As Double = startRange


                While current <= endRange
                    hours.Add(CInt(current))
                    current += 1
                End While


            Next
            ' The slider contents replace the stored primary hours completely.
            HourProtectionRule.Settings.PrimaryHours = hours

            ''Set the secondary protected hours
            If HourProtectionRule.HasSecondaryHours Then
                ' Built the same way as the primary hours, from the secondary slider's thumbs.
                Dim secondaryHours As New List(Of Integer)
                For Each s As Telerik.Windows.Controls.RangeSliderThumb In Me.SecondaryHourProtectionSlider.Thumbs
                    Dim startRange As Double = s.RangeStart
                    Dim endRange As Double = s.RangeEnd - 1
                    Dim current As Double = startRange


                    While current <= endRange
                        secondaryHours.Add(CInt(current))
                        current += 1
                    End While


                Next
                HourProtectionRule.Settings.SecondaryHours = secondaryHours
            End If


            ' Runs after the hours are written back, so the range count below reflects what the
            ' user set on the slider.
            Select Case Me.Rule.RuleNumber

                Case CType(70027, RuleNumberEnum) To CType(70029, RuleNumberEnum),
                     CType(70227, RuleNumberEnum) To CType(70229, RuleNumberEnum),
                     CType(70327, RuleNumberEnum) To CType(70329, RuleNumberEnum),
                     CType(70427, RuleNumberEnum) To CType(70429, RuleNumberEnum),
                     CType(70627, RuleNumberEnum) To CType(70629, RuleNumberEnum)

                    ' Exactly two separate primary ranges are required for these rule numbers. On
                    ' failure the dialog stays open, but the rule's settings already hold the
                    ' slider hours.
                    If HourProtectionRule.Settings.GetPrimaryHoursInRanges().Count <> 2 Then
                        MessageBox.Show(RuleResources.YouMustHaveExactly2SeparateHourRangesSpecifiedToUseDriveTimeHourProtectionRuleText, ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
                        Return
                    End If


            End Select

        End If

        ' Reaching here means every check passed; the watcher is told before DialogResult is set,
        ' which closes a modal dialog.
        _WindowWatcher.UserClickedOk()
        Me.DialogResult = True


    End Sub

    Private Sub CancelButton_Click(sender As Object, e As RoutedEventArgs) Handles CancelButton.Click
        ' Only the watcher is notified here; DialogResult is not set by this handler.
        _WindowWatcher.UserClickedCancel()
    End Sub

    ''' <summary>
    ''' Item type used to query the available rules; it is set by the constructor before
    ''' PopulateRules runs.
    ''' </summary>
    Public Property ItemType As MyriadItemTypes
        Get
            Return _ItemType
        End Get
        Set(value As MyriadItemTypes)
            If Not _ItemType.Equals(value) Then
                _ItemType = value
                NotifyPropertyChanged(NameOf(ItemType))
            End If
        End Set
    End Property
    Private _ItemType As MyriadItemTypes

    Private Sub OnPrimaryRangeSliderThumbSelectedRangeChanged(sender As Object, e As Telerik.Windows.RadRoutedEventArgs)
        'Not used
    End Sub

    ''' <summary>
    ''' Appends one range of a single hour after the last primary thumb, or at hour 12 when there
    ''' are none.
    ''' </summary>
    Private Sub AddPrimaryHourProtectionRangeButton_Click(sender As Object, e As RoutedEventArgs) Handles AddPrimaryHourProtectionRangeButton.Click
        'Look for a gap after the last primary hour range that has and add another range there

        Select Case Me.Rule.RuleNumber

            Case CType(70027, RuleNumberEnum) To CType(70029, RuleNumberEnum),
                 CType(70227, RuleNumberEnum) To CType(70229, RuleNumberEnum),
                 CType(70327, RuleNumberEnum) To CType(70329, RuleNumberEnum),
                 CType(70427, RuleNumberEnum) To CType(70429, RuleNumberEnum),
                 CType(70627, RuleNumberEnum) To CType(70629, RuleNumberEnum)

                ' This counts the slider's thumbs, not the ranges in the rule's stored settings. The
                ' settings are rewritten from the thumbs only in OkButton_Click.
                If Me.PrimaryHourProtectionSlider.Thumbs.Count >= 2 Then
                    MessageBox.Show(RuleResources.YouMustHaveExactly2SeparateHourRangesSpecifiedToUseDriveTimeHourProtectionRuleText, ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
                    Return
                End If


        End Select

        ' Only the last thumb is checked, so the new range is placed after whatever range is last
        ' in the collection.
        Dim thumb As Telerik.Windows.Controls.RangeSliderThumb = CType(PrimaryHourProtectionSlider.Thumbs.LastOrDefault(), Telerik.Windows.Controls.RangeSliderThumb)

        ' A last thumb ending at 22 or later leaves no room for a range of one hour after a gap.
        If thumb IsNot Nothing AndAlso thumb.RangeEnd >= 22 Then
            MessageBox.Show(DatabaseResources.ThereNoRoomToAddAnotherHourRangeAfterLastExistingHourRangeText, ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
            Return
        End If

        ' Leaves a one-hour gap after the last thumb. For example, a thumb ending at 16 gives a
        ' new thumb from 17 to 18, and one ending at 21 gives 22 to 23.
        Dim newStartPosition As Double = If(thumb IsNot Nothing, thumb.RangeEnd + 1, 12)
        Dim newEndPosition As Double = newStartPosition + 1

        Dim newThumb As New Telerik.Windows.Controls.RangeSliderThumb With {
                            .RangeStart = newStartPosition,
                            .RangeEnd = newEndPosition
                        }
        ' The new range lives only on the slider until OK writes it into the settings.
        Me.PrimaryHourProtectionSlider.Thumbs.Add(newThumb)

    End Sub

    ''' <summary>
    ''' Removes the last primary thumb, always keeping at least one.
    ''' </summary>
    Private Sub RemovePrimaryHourProtectionRangeButton_Click(sender As Object, e As RoutedEventArgs) Handles RemovePrimaryHourProtectionRangeButton.Click
        ' The slider must keep at least one range, whatever the rule number.
        If Me.PrimaryHourProtectionSlider.Thumbs.Count <= 1 Then
            MessageBox.Show(DatabaseResources.YouCannotRemoveLastRangeText, ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Return
        End If

        Select Case Me.Rule.RuleNumber

            Case CType(70027, RuleNumberEnum) To CType(70029, RuleNumberEnum),
                 CType(70227, RuleNumberEnum) To CType(70229, RuleNumberEnum),
                 CType(70327, RuleNumberEnum) To CType(70329, RuleNumberEnum),
                 CType(70427, RuleNumberEnum) To CType(70429, RuleNumberEnum),
                 CType(70627, RuleNumberEnum) To CType(70629, RuleNumberEnum)

                ' This count comes from the rule's stored settings, which were last written when
                ' the rule was loaded or OK was clicked, not from the current thumbs.
                If HourProtectionRule.Settings.GetPrimaryHoursInRanges().Count <= 2 Then
                    MessageBox.Show(RuleResources.YouMustHaveExactly2SeparateHourRangesSpecifiedToUseDriveTimeHourProtectionRuleText, ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
                    Return
                End If


        End Select

        ' Removes the thumb added most recently, or the last one loaded from the settings.
        Me.PrimaryHourProtectionSlider.Thumbs.RemoveAt(Me.PrimaryHourProtectionSlider.Thumbs.Count - 1)
    End Sub

    ''' <summary>
    ''' Same placement rules as the primary add, applied to the secondary slider.
    ''' </summary>
    Private Sub AddSecondaryHourProtectionRangeButton_Click(sender As Object, e As RoutedEventArgs) Handles AddSecondaryHourProtectionRangeButton.Click

        Select Case Me.Rule.RuleNumber

            Case CType(70027, RuleNumberEnum) To CType(70029, RuleNumberEnum),
                 CType(70227, RuleNumberEnum) To CType(70229, RuleNumberEnum),
                 CType(70327, RuleNumberEnum) To CType(70329, RuleNumberEnum),
                 CType(70427, RuleNumberEnum) To CType(70429, RuleNumberEnum),
                 CType(70627, RuleNumberEnum) To CType(70629, RuleNumberEnum)

                ' Drive-time rules refuse a third secondary range, based on the number of thumbs
                ' on the slider.
                If Me.SecondaryHourProtectionSlider.Thumbs.Count >= 2 Then
                    MessageBox.Show(RuleResources.YouMustHaveExactly2SeparateHourRangesSpecifiedToUseDriveTimeHourProtectionRuleText, ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
                    Return
                End If


        End Select

        ' As on the primary slider, only the last secondary thumb decides where the new range
        ' goes.
        Dim thumb As Telerik.Windows.Controls.RangeSliderThumb = CType(SecondaryHourProtectionSlider.Thumbs.LastOrDefault(), Telerik.Windows.Controls.RangeSliderThumb)

        ' Same limit as the primary slider: nothing is added after a range ending at 22 or later.
        If thumb IsNot Nothing AndAlso thumb.RangeEnd >= 22 Then
            MessageBox.Show(DatabaseResources.ThereNoRoomToAddAnotherHourRangeAfterLastExistingHourRangeText, ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
            Return
        End If


        ' With no secondary thumbs the new range starts at 12; otherwise it starts one hour after
        ' the last thumb ends.
        Dim newStartPosition As Double = If(thumb IsNot Nothing, thumb.RangeEnd + 1, 12)
        Dim newEndPosition As Double = newStartPosition + 1

        Dim newThumb As New Telerik.Windows.Controls.RangeSliderThumb With {
                            .RangeStart = newStartPosition,
                            .RangeEnd = newEndPosition
                        }
        Me.SecondaryHourProtectionSlider.Thumbs.Add(newThumb)
    End Sub

    ''' <summary>
    ''' Removes the last secondary thumb, keeping at least one.
    ''' </summary>
    Private Sub RemoveSecondaryHourProtectionRangeButton_Click(sender As Object, e As RoutedEventArgs) Handles RemoveSecondaryHourProtectionRangeButton.Click
        If Me.SecondaryHourProtectionSlider.Thumbs.Count <= 1 Then
            MessageBox.Show(DatabaseResources.YouCannotRemoveLastRangeText, ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Return
        End If

        Select Case Me.Rule.RuleNumber

            Case CType(70027, RuleNumberEnum) To CType(70029, RuleNumberEnum),
                 CType(70227, RuleNumberEnum) To CType(70229, RuleNumberEnum),
                 CType(70327, RuleNumberEnum) To CType(70329, RuleNumberEnum),
                 CType(70427, RuleNumberEnum) To CType(70429, RuleNumberEnum),
                 CType(70627, RuleNumberEnum) To CType(70629, RuleNumberEnum)

                ' The limit for these rule numbers is checked against the stored secondary ranges,
                ' not the slider's current thumbs.
                If HourProtectionRule.Settings.GetSecondaryHoursInRanges().Count <= 2 Then
                    MessageBox.Show(RuleResources.YouMustHaveExactly2SeparateHourRangesSpecifiedToUseDriveTimeHourProtectionRuleText, ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
                    Return
                End If


        End Select

        ' Only the slider changes; the stored secondary hours are replaced when OK is clicked.
        Me.SecondaryHourProtectionSlider.Thumbs.RemoveAt(Me.SecondaryHourProtectionSlider.Thumbs.Count - 1)
    End Sub
End Class
End Namespace
