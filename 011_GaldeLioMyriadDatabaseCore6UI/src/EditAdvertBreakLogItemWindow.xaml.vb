' A WPF dialog for editing an advert-break log item. EditAdvertItem loads the item's category
' choice, reference time and break limits into bindable properties, shows the window modally, and
' on OK writes the edited values back into the same LogItem. Break limits are filled in layers:
' first the field initialisers, then positive station scheduling values, then any values in the
' JSON stored on the item. The public constructor must be used, because EditAdvertItem reads
' categories and settings through the database and station id it stores.
Imports System.ComponentModel
Imports System.Windows
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports Telerik.Windows.Controls
Imports Newtonsoft.Json

Public Class EditAdvertBreakLogItemWindow
    Implements INotifyPropertyChanged
    Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Every property setter calls this with its own name as a string literal, so renaming a
    ''' property also means changing its literal or bindings stop updating.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Private ReadOnly _WindowWatcher = New WindowWatcher(Me)

    Private Sub OkButton_Click(sender As Object, e As RoutedEventArgs) Handles OkButton.Click
        ' IsChecked is a nullable Boolean. An indeterminate (Nothing) state enters this block, but
        ' the inner test requires a value, so it still lets OK proceed. If the button is checked
        ' and FirstCategoryNumber is 0, the message shows and the dialog stays open.
        If SpecificAdvertCategoryRadioButton.IsChecked Is Nothing OrElse SpecificAdvertCategoryRadioButton.IsChecked Then
            If FirstCategoryNumber <= 0 AndAlso SpecificAdvertCategoryRadioButton.IsChecked IsNot Nothing Then
                MessageBox.Show(Localisation.My.Resources.GeneralResources.YouMustSelectCategoryToChooseFromText, ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
                'User has chosen to use a category but hasn't selected one
                Exit Sub
            End If
        End If
        _WindowWatcher.UserClickedOk()
        ' Setting DialogResult closes the window and makes ShowDialog in EditAdvertItem return
        ' True.
        DialogResult = True
    End Sub

    Private Sub CancelButton_Click(sender As Object, e As RoutedEventArgs) Handles CancelButton.Click
        ' This only notifies the watcher and sets no DialogResult here, so the ShowDialog test in
        ' EditAdvertItem treats the outcome as not accepted.
        _WindowWatcher.UserClickedCancel()
    End Sub

    Private _AvailableCategories As List(Of StationAttribute)
    Property AvailableCategories As List(Of StationAttribute)
        Get
            Return _AvailableCategories
        End Get
        Set(value As List(Of StationAttribute))
            ' List does not override Equals, so this compares references. A new list with the same
            ' contents still replaces the old one and raises the notification.
            If _AvailableCategories Is Nothing OrElse Not _AvailableCategories.Equals(value) Then
                _AvailableCategories = value
                NotifyPropertyChanged("AvailableCategories")
                ' The first category becomes the default selection. EditAdvertItem overwrites it
                ' afterwards when the item already has a category. An empty list leaves
                ' FirstCategoryNumber unchanged.
                If _AvailableCategories IsNot Nothing AndAlso _AvailableCategories.Count > 0 Then
                    FirstCategoryNumber = _AvailableCategories.First.AttributeNumber
                End If
            End If
        End Set
    End Property

    Private _FirstCategoryNumber As Integer
    Property FirstCategoryNumber As Integer
        Get
            Return _FirstCategoryNumber
        End Get
        Set(value As Integer)
            If Not _FirstCategoryNumber.Equals(value) Then
                _FirstCategoryNumber = value
                NotifyPropertyChanged("FirstCategoryNumber")
            End If
        End Set
    End Property

    Private _ReferenceDateTime As DateTime
    Property ReferenceDateTime As DateTime
        Get
            Return _ReferenceDateTime
        End Get
        Set(value As DateTime)
            If Not _ReferenceDateTime.Equals(value) Then
                _ReferenceDateTime = value
                NotifyPropertyChanged("ReferenceDateTime")
            End If
        End Set
    End Property

    Private _ItemType As MyriadItemTypes
    Property ItemType As MyriadItemTypes
        Get
            Return _ItemType
        End Get
        Set(value As MyriadItemTypes)
            If Not _ItemType.Equals(value) Then
                _ItemType = value
                ' For an advert break the description is not refreshed, so it keeps its previous
                ' value, which is Nothing on a fresh window.
                If value <> MyriadItemTypes.AdvertBreak Then
                    ItemTypeDescription = (New FilterItemType(value))?.ItemDescription
                End If
                NotifyPropertyChanged("ItemType")
            End If
        End Set
    End Property

    Private _ItemTypeDescription As String
    Property ItemTypeDescription As String
        Get
            Return _ItemTypeDescription
        End Get
        Set(value As String)
            ' A Nothing current value always takes the new value and notifies, even when the new
            ' value is also Nothing.
            If _ItemTypeDescription Is Nothing OrElse Not _ItemTypeDescription.Equals(value) Then
                _ItemTypeDescription = value
                NotifyPropertyChanged("ItemTypeDescription")
            End If
        End Set
    End Property

    Private _IsClockEditorMode As Boolean
    Property IsClockEditorMode As Boolean
        Get
            Return _IsClockEditorMode
        End Get
        Set(value As Boolean)
            If Not _IsClockEditorMode.Equals(value) Then
                _IsClockEditorMode = value
                NotifyPropertyChanged("IsClockEditorMode")
            End If
        End Set
    End Property

    Private _UseEstimatedAdvertBreakDuration As Boolean = False
    Property UseEstimatedAdvertBreakDuration As Boolean
        Get
            Return _UseEstimatedAdvertBreakDuration
        End Get
        Set(value As Boolean)
            If Not _UseEstimatedAdvertBreakDuration.Equals(value) Then
                _UseEstimatedAdvertBreakDuration = value
                NotifyPropertyChanged("UseEstimatedAdvertBreakDuration")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Three minutes is used when neither the station settings nor the item's JSON supply a
    ''' positive estimate.
    ''' </summary>
    Private _EstimatedDuration As TimeSpan = TimeSpan.FromMinutes(3)
    Property EstimatedDuration As TimeSpan
        Get
            Return _EstimatedDuration
        End Get
        Set(value As TimeSpan)
            ' Negative input is clamped. For example, minus ten seconds is stored as zero, and no
            ' notification follows if the value was already zero.
            If value < TimeSpan.Zero Then
                value = TimeSpan.Zero
            End If
            If Not _EstimatedDuration.Equals(value) Then
                _EstimatedDuration = value
                NotifyPropertyChanged("EstimatedDuration")
            End If
        End Set
    End Property

    Private _UseMaxAdvertsInBreak As Boolean
    Public Property UseMaxAdvertsInBreak As Boolean
        Get
            Return _UseMaxAdvertsInBreak
        End Get
        Set(value As Boolean)
            If Not _UseMaxAdvertsInBreak.Equals(value) Then
                _UseMaxAdvertsInBreak = value
                NotifyPropertyChanged("UseMaxAdvertsInBreak")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Ten is the fallback when the station sets no positive maximum and the item's JSON has none.
    ''' </summary>
    Private _MaxAdvertsInBreak As Integer = 10
    Public Property MaxAdvertsInBreak As Integer
        Get
            Return _MaxAdvertsInBreak
        End Get
        Set(value As Integer)
            If Not _MaxAdvertsInBreak.Equals(value) Then
                _MaxAdvertsInBreak = value
                NotifyPropertyChanged("MaxAdvertsInBreak")
            End If
        End Set
    End Property

    Private _UseMaxAdvertBreakDuration As Boolean = False
    Public Property UseMaxAdvertBreakDuration As Boolean
        Get
            Return _UseMaxAdvertBreakDuration
        End Get
        Set(value As Boolean)
            If Not _UseMaxAdvertBreakDuration.Equals(value) Then
                _UseMaxAdvertBreakDuration = value
                NotifyPropertyChanged("UseMaxAdvertBreakDuration")
            End If
        End Set
    End Property

    Private _MaxAdvertBreakDuration As TimeSpan = TimeSpan.FromMinutes(3)
    Public Property MaxAdvertBreakDuration As TimeSpan
        Get
            Return _MaxAdvertBreakDuration
        End Get
        Set(value As TimeSpan)
            If value < TimeSpan.Zero Then
                value = TimeSpan.Zero
            End If
            If Not _MaxAdvertBreakDuration.Equals(value) Then
                _MaxAdvertBreakDuration = value
                NotifyPropertyChanged("MaxAdvertBreakDuration")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Edits the given item in place and returns True on OK, False otherwise. Categories are
    ''' assigned before the category test below, so the item's own category replaces the default
    ''' first category chosen by AvailableCategories.
    ''' </summary>
    Public Function EditAdvertItem(ByVal item As LogItem, clockEditorMode As Boolean) As Boolean
        ___BRDebug.EnterMethod2(DebugMode.Detail, "")
        IsClockEditorMode = clockEditorMode

        ItemType = item.ItemType
        Dim logItem As LogItem = item
        ' A Nothing result becomes an empty list, so the Find call after OK never runs on Nothing.
        Dim fullCategories As List(Of StationAttribute) = _MyriadDatabaseBasic.GetStationAttributes(_StationId, MediaItemTypes.Advert, AttributeTypeInfo.AttributesTypeEnum.Category, True)
        If fullCategories Is Nothing Then
            fullCategories = New List(Of StationAttribute)
        End If
        AvailableCategories = fullCategories
        ' SpecifyKind only relabels the value without converting it. The stored UTC clock time is
        ' shown as-is, and the reverse relabel after OK writes it back unchanged.
        ReferenceDateTime = DateTime.SpecifyKind(logItem.ReferenceDateTimeUtc, DateTimeKind.Local)
        ___BRDebug.Append($"In: Reference Time: '{ReferenceDateTime}'", DebugMode.Detail, DebugIndent.None)

        ' Precedence is a scheduled category first, then Information(2), then any category. For
        ' example, no scheduled category and Information(2) = 5 selects specific category 5, while
        ' Information(2) = -1 selects any.
        If logItem.SchedulerSettings.GetFirstScheduledAttribute(AttributeTypeInfo.AttributesTypeEnum.Category) > 0 Then
            'This item has a scheduled category.  This will always be first.
            SpecificAdvertCategoryRadioButton.IsChecked = True
            FirstCategoryNumber = logItem.SchedulerSettings.GetFirstScheduledAttribute(AttributeTypeInfo.AttributesTypeEnum.Category)
        ElseIf logItem.Information(2) >= 0 Then
            SpecificAdvertCategoryRadioButton.IsChecked = True
            FirstCategoryNumber = CInt(logItem.Information(2))
        Else
            AnyAdvertCategoryRadioButton.IsChecked = True
        End If

        Dim stationSettings = _MyriadDatabaseBasic.GetStationSettings(_StationId, True)
        ' Station values replace the defaults only when positive, so zero or negative settings
        ' keep the field initialisers.
        If stationSettings.Scheduling.MaxAdvertsInBreak > 0 Then
            MaxAdvertsInBreak = stationSettings.Scheduling.MaxAdvertsInBreak
        End If

        If stationSettings.Scheduling.MaxAdvertBreakDuration > TimeSpan.Zero Then
            MaxAdvertBreakDuration = stationSettings.Scheduling.MaxAdvertBreakDuration
        End If
        If stationSettings.Scheduling.EstimatedAdvertBreakDuration > TimeSpan.Zero Then
            EstimatedDuration = stationSettings.Scheduling.EstimatedAdvertBreakDuration
        End If

        ' VB compares Nothing as an empty string here, so both an empty and a Nothing Settings
        ' skip the JSON.
        If logItem.Settings > "" Then
            Try
                ' Each limit in the JSON may be null. A null limit unticks its Use flag and keeps
                ' the value from the station or default. A parse failure is swallowed, leaving the
                ' flags and values as set above.
                Dim advertBreakSettings As AdvertBreakSettings = JsonConvert.DeserializeObject(Of AdvertBreakSettings)(logItem.Settings)
                UseMaxAdvertsInBreak = advertBreakSettings.MaxAdvertsInBreak IsNot Nothing
                If advertBreakSettings.MaxAdvertsInBreak IsNot Nothing Then
                    MaxAdvertsInBreak = advertBreakSettings.MaxAdvertsInBreak
                End If

                UseMaxAdvertBreakDuration = advertBreakSettings.MaxBreakDuration IsNot Nothing
                If advertBreakSettings.MaxBreakDuration IsNot Nothing Then
                    MaxAdvertBreakDuration = advertBreakSettings.MaxBreakDuration
                End If
                UseEstimatedAdvertBreakDuration = advertBreakSettings.EstimatedDuration IsNot Nothing
                If advertBreakSettings.EstimatedDuration IsNot Nothing Then
                    EstimatedDuration = advertBreakSettings.EstimatedDuration
                End If
            Catch ex As Exception

            End Try
        End If

        ' ShowDialog blocks until the window closes. Only a True result writes anything back to
        ' the item.
        If ShowDialog = True Then
            ___BRDebug.Append($"Out: Reference Time: '{ReferenceDateTime}'", DebugMode.Detail, DebugIndent.None)
            ' Relabels the edited local-kind value as UTC without shifting it, mirroring the load
            ' step.
            logItem.ReferenceDateTimeUtc = DateTime.SpecifyKind(ReferenceDateTime, DateTimeKind.Utc)

            ' The media id is cleared on every accepted edit.
            logItem.MediaId = 0
            If SpecificAdvertCategoryRadioButton.IsChecked Then
                logItem.Information(2) = FirstCategoryNumber
                ' The description comes from the full category list. An unknown category number
                ' gives an empty string.
                logItem.InformationString(2) = If(fullCategories.Find(Function(attribute As StationAttribute)
                                                                          Return attribute.AttributeNumber = FirstCategoryNumber
                                                                      End Function)?.Description, "")
                ' A number of 0 or less clears all scheduled categories, leaving the item to pick
                ' any category despite the specific choice.
                If FirstCategoryNumber <= 0 Then
                    'User selected specific category but didn't choose one - stil select any
                    logItem.SchedulerSettings.RemoveAllScheduledAttributesByType(_StationId, AttributeTypeInfo.AttributesTypeEnum.Category)
                Else
                    logItem.SetFirstScheduledAttribute(_StationId, AttributeTypeInfo.AttributesTypeEnum.Category, FirstCategoryNumber)
                End If
            Else
                ' Minus one marks "any category", matching the load test that treats
                ' Information(2) >= 0 as specific.
                logItem.Information(2) = -1
                logItem.InformationString(2) = ""
                logItem.SchedulerSettings.RemoveAllScheduledAttributesByType(_StationId, AttributeTypeInfo.AttributesTypeEnum.Category)
            End If
            Try
                ' Unticked limits are written as null, so the next load unticks them again. For
                ' example, UseMaxAdvertsInBreak True with 8 stores 8; False stores null whatever
                ' the number shows.
                Dim settings As New AdvertBreakSettings With {.MaxAdvertsInBreak = If(UseMaxAdvertsInBreak, MaxAdvertsInBreak, CType(Nothing, Integer?)),
                    .MaxBreakDuration = If(UseMaxAdvertBreakDuration, MaxAdvertBreakDuration, CType(Nothing, TimeSpan?)),
                    .EstimatedDuration = If(UseEstimatedAdvertBreakDuration, EstimatedDuration, CType(Nothing, TimeSpan?))}
                logItem.Settings = JsonConvert.SerializeObject(settings)
            Catch ex As Exception

            End Try

            ' ShowDialog has already returned here, so Close only makes sure the window is shut
            ' before the result is returned.
            Me.Close()
            ___BRDebug.ExitMethod2(DebugMode.Detail, "Success")
            Return True
        Else
            Me.Close()
            ___BRDebug.ExitMethod2(DebugMode.Detail, "Cancelled")
            Return False
        End If
    End Function

    ''' <summary>
    ''' EditAdvertItem reads categories and station settings through this database, always for this
    ''' station id.
    ''' </summary>
    Private ReadOnly _MyriadDatabaseBasic As MyriadDatabaseBase
    Private ReadOnly _StationId As Integer
    Private ReadOnly _SchedulePlusEnabled As Boolean
    ''' <summary>
    ''' Without a database or station id, EditAdvertItem could not load categories, so this
    ''' constructor stays private.
    ''' </summary>
    Private Sub New()
        'Just to prevent it being used
        InitializeComponent()
    End Sub

    Public Sub New(ByVal database As MyriadDatabaseBase, stationId As Integer, schedulePlusEnabled As Boolean)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _MyriadDatabaseBasic = database
        _StationId = stationId
        _SchedulePlusEnabled = schedulePlusEnabled

    End Sub

    Protected Overrides Sub OnSourceInitialized(e As EventArgs)
        ' In dark theme the window is hooked for background handling once its native handle
        ' exists, which is why this runs here rather than in the constructor.
        If TelerikMethods.Current.IsDarkTheme Then BackgroundColourManager.HookWindowForBackground(Me)
    End Sub

    Private Sub Me_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' Runs on load so that culture-dependent formatting in the pickers follows the configured
        ' culture.
        HelperWpf.SetFrameworkElementCulture(Me)
    End Sub

    ''' <summary>
    ''' Changes the step size of spin actions on both duration pickers. SpinAction values 1 and 3
    ''' count as an increase, and other non-zero values as a decrease. Section type 2 steps by ten
    ''' seconds and section type 3 by one minute. For example, 00:03:00 becomes 00:03:10 on an
    ''' increase in section 2, and 00:02:00 on a decrease in section 3. Other sections keep the
    ''' picker's own stepping.
    ''' </summary>
    Private Sub BreakDurationTimeSpanPicker_ValueEditing(sender As Object, e As Telerik.Windows.Controls.TimeSpanPicker.ValueEditingEventArgs) Handles MaxBreakDurationTimeSpanPicker.ValueEditing, ExpectedBreakDurationTimeSpanPicker.ValueEditing
        If e.NewValue IsNot Nothing AndAlso e.CurrentValue IsNot Nothing AndAlso e.SpinAction <> 0 Then
            Dim delta = If(e.SpinAction = 1 OrElse e.SpinAction = 3, 1, -1)
            Select Case e.SectionType
                Case 2
                    e.NewValue = e.CurrentValue.Value.Add(TimeSpan.FromSeconds(10 * delta))
                Case 3
                    e.NewValue = e.CurrentValue.Value.Add(TimeSpan.FromMinutes(delta))
            End Select
        End If
    End Sub

End Class
