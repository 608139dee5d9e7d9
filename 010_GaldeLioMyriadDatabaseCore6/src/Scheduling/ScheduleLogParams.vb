' Holds the settings for one scheduling run: an hour-aligned UTC start and end window, hour
' restrictions for each weekday, a fixed set of numbered step tasks, and the song, link and
' station-export lists that a view binds to. Most property setters compare against the stored
' value and raise PropertyChanged only on a change. The start and end setters snap to hour
' boundaries and push each other forward or back so the window does not invert. Day restrictions
' are keyed 1 to 7 with Sunday as 7, and reach JSON through a private list property that drops
' entries still at defaults and rebuilds the dictionary on load.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports Newtonsoft.Json
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.StationExports
Imports GaldeLio.MyriadMediaEngineCore6

Namespace Scheduling

  Public Class ScheduleLogParams
    Implements INotifyPropertyChanged

    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Protected Friend so the property setters here, and code elsewhere in the assembly, can raise
    ''' the event for this instance.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(propName As String)
      RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub


    ''' <summary>
    ''' Fills in a default restriction for any of the days 1 to 7 missing from the given dictionary,
    ''' so IsHourRestricted finds an entry for every day. Nothing becomes a new dictionary of seven
    ''' defaults. A dictionary passed in is changed in place before being stored.
    ''' </summary>
    Public Sub SetDayHourRestrictions(newValue As Dictionary(Of Integer, DayHourRestriction))

      If newValue Is Nothing Then
        newValue = New Dictionary(Of Integer, DayHourRestriction)
      End If

      For nDayOfWeek As Integer = 1 To 7
        If Not newValue.ContainsKey(nDayOfWeek) Then
          Dim dayHourRestriction As New DayHourRestriction With {
            .DayOfWeek = nDayOfWeek
          }
          newValue.Add(nDayOfWeek, dayHourRestriction)
        End If
      Next

      Me.DayHourRestrictions = newValue

    End Sub


#Region "Properties"

    ''' <summary>
    ''' The field initializer bypasses the setter, so this local midnight converted to UTC is not
    ''' rounded to the hour; in a zone with a half-hour offset it keeps minute 30.
    ''' </summary>
    Private _StartDateTimeUtc As Date = Date.Today.ToUniversalTime
    Public Property StartDateTimeUtc As Date
      Get
        Return Me._StartDateTimeUtc
      End Get
      Set(value As Date)
        'No minutes or seconds
        If value.Minute <> 0 OrElse value.Second <> 0 OrElse value.Kind = DateTimeKind.Local Then
          ' Rounds down to the start of the hour in UTC, for example 10:25:30 becomes 10:00:00
          ' Utc. A non-local value already on the hour skips this and keeps its Kind.
          value = value.ToUniversalTime
          value = Date.SpecifyKind(value.Date.AddHours(value.Hour), DateTimeKind.Utc)
        End If
        ' Date.Equals compares ticks only, so the same instant with a different Kind counts as
        ' unchanged and is not stored.
        If Me._StartDateTimeUtc.Equals(value) = False Then
          Me._StartDateTimeUtc = value
          NotifyPropertyChanged("StartDateTimeUtc")
          ' When start passes end, end moves to the last second of the start hour, for example
          ' start 15:00 with end 12:59:59 gives end 15:59:59; this goes through the EndDateTimeUtc
          ' setter, which raises its own notification.
          If Me._StartDateTimeUtc > Me._EndDateTimeUtc Then
            Me.EndDateTimeUtc = Me._StartDateTimeUtc.AddHours(1).AddSeconds(-1)
          End If
        End If
      End Set
    End Property

    ''' <summary>
    ''' Last second of today in local time, converted to UTC; like the start default it skips the
    ''' setter's snapping.
    ''' </summary>
    Private _EndDateTimeUtc As Date = Date.Today.AddDays(1).AddSeconds(-1).ToUniversalTime
    Public Property EndDateTimeUtc As Date
      Get
        Return Me._EndDateTimeUtc
      End Get
      Set(value As Date)
        'End of hour
        If value.Minute <> 59 OrElse value.Second <> 59 OrElse value.Kind = DateTimeKind.Local Then
          ' Snaps to the last second of the hour in UTC, for example 14:20:10 becomes 14:59:59. A
          ' non-local value already ending in :59:59 is kept as is.
          value = value.ToUniversalTime
          ' Hour + 1 can be 24, which AddHours rolls into the next day before the second is taken
          ' off, so 23:10 still becomes 23:59:59 on the same date.
          value = value.Date.AddHours(value.Hour + 1).AddSeconds(-1)
          value = Date.SpecifyKind(value, DateTimeKind.Utc)
        End If
        If Me._EndDateTimeUtc.Equals(value) = False Then
          Me._EndDateTimeUtc = value
          NotifyPropertyChanged("EndDateTimeUtc")
          ' An end moved before the start pulls the start back to the top of the end hour, for
          ' example end 08:59:59 with start 10:00 gives start 08:00.
          If Me._EndDateTimeUtc < Me._StartDateTimeUtc Then
            Me.StartDateTimeUtc = Me._EndDateTimeUtc.Date.AddHours(Me._EndDateTimeUtc.Hour)
          End If
        End If
      End Set
    End Property

    Private _DayHourRestrictions As Dictionary(Of Integer, DayHourRestriction)
    ''' <summary>
    ''' Ordered by every day of the week including Sunday
    ''' </summary>
    <JsonIgnore>
    Public Property DayHourRestrictions As Dictionary(Of Integer, DayHourRestriction)
      Get
        Return Me._DayHourRestrictions
      End Get
      Set(value As Dictionary(Of Integer, DayHourRestriction))
        ' Dictionary does not override Equals, so only a different instance counts as a change;
        ' adding or editing entries in the stored dictionary raises no notification.
        If Me._DayHourRestrictions Is Nothing OrElse
           Me._DayHourRestrictions.Equals(value) = False Then
          Me._DayHourRestrictions = value
          NotifyPropertyChanged("DayHourRestrictions")
        End If
      End Set
    End Property

    ''' <summary>
    ''' True when any hour value of any day is greater than zero; False when the dictionary is
    ''' Nothing or every value is zero or less.
    ''' </summary>
    Public Function HasAnyHourRestrictions() As Boolean
      If Me.DayHourRestrictions IsNot Nothing Then
        Return Me.DayHourRestrictions.Any(Function(pair)
                                            Return pair.Value.HourRestrictions.Any(Function(i) i > 0)
                                          End Function)
      End If
      Return False
    End Function

    ''' <summary>
    ''' Checks if the hour represented by the datetime is disabled for scheduling
    ''' </summary>
    ''' <param name="hourDateTimeUtc">any datetime in utc during the hour to check represented in 24 hours ie 00:00 to 23.59 minutes</param>
    ''' <returns></returns>
    Public Function IsHourRestricted(hourDateTimeUtc As Date) As Boolean

      If Me.DayHourRestrictions Is Nothing Then
        Return False
      Else
        ' Weekday and hour are taken from local time, so restrictions follow the local clock. For
        ' example 02:00 UTC Monday in a zone five hours behind is Sunday 21:00 locally.
        Dim nDayOfWeek As DayOfWeek = hourDateTimeUtc.ToLocalTime.DayOfWeek
        ' DayOfWeek counts Sunday as 0; moving it to 7 matches the 1 to 7 keys, so Monday is 1 and
        ' Sunday is 7.
        If nDayOfWeek = DayOfWeek.Sunday Then
          nDayOfWeek = DayOfWeek.Saturday + 1
        End If
        Dim nLocalHour As Integer = hourDateTimeUtc.ToLocalTime.Hour
        Dim dayHourRestriction As DayHourRestriction = Nothing
        ' The count check keeps the index in range: hour 23 needs at least 24 entries, and a
        ' shorter list means the hour is treated as unrestricted. A day with no key is also
        ' unrestricted.
        If Me.DayHourRestrictions.TryGetValue(nDayOfWeek, dayHourRestriction) AndAlso
           dayHourRestriction.HourRestrictions.Count >= nLocalHour + 1 Then
          Return (dayHourRestriction.HourRestrictions(nLocalHour) <> 0)
        End If
      End If
      Return False

    End Function

    ''' <summary>
    ''' Used to serialize DayHourRestrictions in json
    ''' </summary>
    ''' <returns></returns>
    <JsonProperty("DayHourRestrictions")>
    Private Property DayHourRestrictionsSerializer As List(Of DayHourRestriction)
      Get
        Dim dayHourRestrictions As List(Of GaldeLio.MyriadMediaEngineCore6.DayHourRestriction)
        ' Returns Nothing when there is no dictionary, it is empty, or every day is still at its
        ' defaults, so an unrestricted schedule writes no day entries.
        If Me._DayHourRestrictions Is Nothing OrElse Me._DayHourRestrictions.Count = 0 Then
          Return Nothing
        Else
          'keep only those that are not defaults
          dayHourRestrictions = New List(Of DayHourRestriction)
          For Each pair As KeyValuePair(Of Integer, DayHourRestriction) In Me._DayHourRestrictions
            If pair.Value.CheckIsSetToDefaults() = False Then
              dayHourRestrictions.Add(pair.Value)
            End If
          Next
          If dayHourRestrictions.Count = 0 Then
            Return Nothing
          Else
            Return dayHourRestrictions
          End If
        End If
      End Get
      Set(value As List(Of DayHourRestriction))
        ' Each loaded entry is keyed by its own DayOfWeek; two entries with the same day make
        ' Dictionary.Add throw. Days absent from the list are not refilled here, and the field is
        ' written directly, so no notification is raised.
        Dim newValue As New Dictionary(Of Integer, DayHourRestriction)
        If value IsNot Nothing Then
          For Each hourRestriction As GaldeLio.MyriadMediaEngineCore6.DayHourRestriction In value
            newValue.Add(hourRestriction.DayOfWeek, hourRestriction)
          Next
        End If
        Me._DayHourRestrictions = newValue
      End Set
    End Property

    ''' <summary>
    ''' Each task gets a "step n" prefix built from a resource format string, a resource caption,
    ''' IsVisible True and the given ShowCheckBox flag. The instances are read-only, so a view keeps
    ''' one object per step and changes only its properties.
    ''' </summary>
    Private ReadOnly _RemoveAllItemsTask As New SchedulingTask(String.Format(My.Resources.DatabaseResources.StepValueColonText, 1), My.Resources.DatabaseResources.RemoveAllItemsIncludingHourTemplatesText, True, True)
    Public ReadOnly Property RemoveAllItemsTask As SchedulingTask
      Get
        Return Me._RemoveAllItemsTask
      End Get
    End Property

    ''' <summary>
    ''' Passes False for ShowCheckBox, as the song and link steps do; the other steps pass True.
    ''' </summary>
    Private ReadOnly _CreateScheduleTask As New SchedulingTask(String.Format(My.Resources.DatabaseResources.StepValueColonText, 1), My.Resources.DatabaseResources.CreateImportScheduleTemplateText, True, False)
    Public ReadOnly Property CreateScheduleTask As SchedulingTask
      Get
        Return Me._CreateScheduleTask
      End Get
    End Property

    Private ReadOnly _ScheduleSongsTask As New SchedulingTask(String.Format(My.Resources.DatabaseResources.StepValueColonText, 2), My.Resources.DatabaseResources.ScheduleSongsFromTheseCategoriesInThisOrderColonText, True, False)
    Public ReadOnly Property ScheduleSongsTask As SchedulingTask
      Get
        Return Me._ScheduleSongsTask
      End Get
    End Property

    Private ReadOnly _ScheduleLinksTask As New SchedulingTask(String.Format(My.Resources.DatabaseResources.StepValueColonText, 3), My.Resources.DatabaseResources.ScheduleLinksFromTheseCategoriesInThisOrderColonText, True, False)
    Public ReadOnly Property ScheduleLinksTask As SchedulingTask
      Get
        Return Me._ScheduleLinksTask
      End Get
    End Property

    Private ReadOnly _ScheduleAdvertsTask As New SchedulingTask(String.Format(My.Resources.DatabaseResources.StepValueColonText, 4), My.Resources.DatabaseResources.MergeTheAdvertBreaksText, True, True)
    Public ReadOnly Property ScheduleAdvertsTask As SchedulingTask
      Get
        Return Me._ScheduleAdvertsTask
      End Get
    End Property

    Private ReadOnly _ShowWarningsTask As New SchedulingTask(String.Format(My.Resources.DatabaseResources.StepValueColonText, 5), My.Resources.DatabaseResources.RunScheduledLogWarningsReportText, True, True)
    Public ReadOnly Property ShowWarningsTask As SchedulingTask
      Get
        Return Me._ShowWarningsTask
      End Get
    End Property

    Private ReadOnly _ShowScheduledLogTask As New SchedulingTask(String.Format(My.Resources.DatabaseResources.StepValueColonText, 6), My.Resources.DatabaseResources.ShowScheduledLogText, True, True)
    Public ReadOnly Property ShowScheduledLogTask As SchedulingTask
      Get
        Return Me._ShowScheduledLogTask
      End Get
    End Property

    ''' <summary>
    ''' Uses the same step number 1 as the remove and create steps.
    ''' </summary>
    Private ReadOnly _RefreshLogTask As New SchedulingTask(String.Format(My.Resources.DatabaseResources.StepValueColonText, 1), My.Resources.DatabaseResources.RefreshItemsTitleTimingInformationFromTheirMediaItemsText, True, True)
    Public ReadOnly Property RefreshLogTask As SchedulingTask
      Get
        Return Me._RefreshLogTask
      End Get
    End Property

    Private ReadOnly _StationExportsTask As New SchedulingTask(String.Format(My.Resources.DatabaseResources.StepValueColonText, 7), My.Resources.DatabaseResources.SendScheduledLogToExternalPlayoutSystemsText, True, True)
    Public ReadOnly Property StationExportsTask As SchedulingTask
      Get
        Return Me._StationExportsTask
      End Get
    End Property

    Private _SongCategories As ObservableCollection(Of CategoryDisplayTask)
    Public Property SongCategories As ObservableCollection(Of CategoryDisplayTask)
      Get
        ' Created on first read so callers never get Nothing; creating it raises no notification.
        If Me._SongCategories Is Nothing Then
          Me._SongCategories = New ObservableCollection(Of CategoryDisplayTask)
        End If
        Return Me._SongCategories
      End Get
      Set(value As ObservableCollection(Of CategoryDisplayTask))
        If Me._SongCategories Is Nothing OrElse
           Me._SongCategories.Equals(value) = False Then
          Me._SongCategories = value
          NotifyPropertyChanged("SongCategories")
        End If
      End Set
    End Property

    Private _LinkCategories As ObservableCollection(Of CategoryDisplayTask)
    Public Property LinkCategories As ObservableCollection(Of CategoryDisplayTask)
      Get
        ' Same lazy creation as SongCategories, without a notification.
        If Me._LinkCategories Is Nothing Then
          Me._LinkCategories = New ObservableCollection(Of CategoryDisplayTask)
        End If
        Return Me._LinkCategories
      End Get
      Set(value As ObservableCollection(Of CategoryDisplayTask))
        If Me._LinkCategories Is Nothing OrElse
           Me._LinkCategories.Equals(value) = False Then
          Me._LinkCategories = value
          NotifyPropertyChanged("LinkCategories")
        End If
      End Set
    End Property

    Private _StationExports As ObservableCollection(Of StationExportsDisplayTask)
    Public Property StationExports As ObservableCollection(Of StationExportsDisplayTask)
      Get
        ' Unlike the category lists, this is not created on read and stays Nothing until assigned.
        Return Me._StationExports
      End Get
      Set(value As ObservableCollection(Of StationExportsDisplayTask))
        If Me._StationExports Is Nothing OrElse
           Me._StationExports.Equals(value) = False Then
          Me._StationExports = value
          NotifyPropertyChanged("StationExports")
        End If
      End Set
    End Property

#End Region

#Region "Construtors"

    ''' <summary>
    ''' Seeds all seven days through the property setter; the field starts as Nothing, so the setter
    ''' stores it and raises PropertyChanged. The result matches SetDayHourRestrictions(Nothing).
    ''' </summary>
    Public Sub New()
      Dim dayhourRestrictions As New Dictionary(Of Integer, DayHourRestriction)
      For nDayOfWeek As Integer = 1 To 7
        Dim dayHourRestriction As New DayHourRestriction With {
            .DayOfWeek = nDayOfWeek
          }
        dayhourRestrictions.Add(nDayOfWeek, dayHourRestriction)
      Next
      Me.DayHourRestrictions = dayhourRestrictions
    End Sub

#End Region

#Region "Inner Classes"

    ''' <summary>
    ''' One entry in the list of scheduling steps: a caption with an optional prefix, checkbox and
    ''' visibility flags, an active flag, and a progress item, each raising PropertyChanged when it
    ''' changes.
    ''' </summary>
    Public Class SchedulingTask
      Implements INotifyPropertyChanged

      Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged
      Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
      End Sub

      Private _CaptionPrefix As String
      Public Property CaptionPrefix As String
        Get
          Return Me._CaptionPrefix
        End Get
        Set(value As String)
          ' While the stored caption is Nothing, any assignment is stored and notified, even
          ' Nothing again; after that, String.Equals compares ordinally and by case.
          If Me._CaptionPrefix Is Nothing OrElse
             Me._CaptionPrefix.Equals(value) = False Then
            Me._CaptionPrefix = value
            NotifyPropertyChanged("CaptionPrefix")
          End If
        End Set
      End Property

      Private _Caption As String
      Public Property Caption As String
        Get
          Return Me._Caption
        End Get
        Set(value As String)
          If Me._Caption Is Nothing OrElse
             Me._Caption.Equals(value) = False Then
            Me._Caption = value
            NotifyPropertyChanged("Caption")
          End If
        End Set
      End Property

      Private _ShowCheckBox As Boolean
      Public Property ShowCheckBox As Boolean
        Get
          Return Me._ShowCheckBox
        End Get
        Set(value As Boolean)
          If Me._ShowCheckBox.Equals(value) = False Then
            Me._ShowCheckBox = value
            NotifyPropertyChanged("ShowCheckBox")
          End If
        End Set
      End Property

      ''' <summary>
      ''' Starts active, so a task takes part unless it is switched off.
      ''' </summary>
      Private _IsActive As Boolean = True
      Public Property IsActive As Boolean
        Get
          Return Me._IsActive
        End Get
        Set(value As Boolean)
          If Me._IsActive.Equals(value) = False Then
            Me._IsActive = value
            NotifyPropertyChanged("IsActive")
          End If
        End Set
      End Property

      Private _IsVisible As Boolean = True
      Public Property IsVisible As Boolean
        Get
          Return Me._IsVisible
        End Get
        Set(value As Boolean)
          If Me._IsVisible.Equals(value) = False Then
            Me._IsVisible = value
            NotifyPropertyChanged("IsVisible")
          End If
        End Set
      End Property

      Private _Progress As ProgressItem
      Public Property Progress As ProgressItem
        Get
          Return Me._Progress
        End Get
        Set(value As ProgressItem)
          ' A change is decided by ProgressItem.Equals, by reference unless that type overrides
          ' it.
          If Me._Progress Is Nothing OrElse
             Me._Progress.Equals(value) = False Then
            Me._Progress = value
            NotifyPropertyChanged("Progress")
          End If
        End Set
      End Property

      ''' <summary>
      ''' Leaves both captions Nothing and ShowCheckBox False, with IsActive and IsVisible at their
      ''' True defaults.
      ''' </summary>
      Public Sub New()

      End Sub

      ''' <summary>
      ''' Goes through the property setters, so each value raises a PropertyChanged event as it is
      ''' set.
      ''' </summary>
      Public Sub New(captionPrefix As String, caption As String, isVisible As Boolean, showCheckbox As Boolean)
        Me.CaptionPrefix = captionPrefix
        Me.Caption = caption
        Me.IsVisible = isVisible
        Me.ShowCheckBox = showCheckbox
      End Sub

    End Class

    ''' <summary>
    ''' A task row for one station attribute, captioned with the attribute description and shown
    ''' with a checkbox.
    ''' </summary>
    Public Class CategoryDisplayTask
      Inherits SchedulingTask

      Private _StationAttribute As StationAttribute
      Public Property StationAttribute As StationAttribute
        Get
          Return Me._StationAttribute
        End Get
        Set(value As StationAttribute)
          ' Stores the attribute without a notification and without updating Caption, which keeps
          ' the description given at construction.
          Me._StationAttribute = value
        End Set
      End Property

      Public Sub New()
      End Sub

      Public Sub New(stationAttribute As StationAttribute, isActive As Boolean)
        ' The null-conditional access lets a Nothing attribute give a Nothing caption instead of
        ' throwing.
        MyBase.New(Nothing, stationAttribute?.Description, True, True)
        Me.StationAttribute = stationAttribute
        Me.IsActive = isActive
      End Sub

      ''' <summary>
      ''' Lists and combo boxes show the caption.
      ''' </summary>
      Public Overrides Function ToString() As String
        Return Me.Caption
      End Function
    End Class

    ''' <summary>
    ''' A task row for one station export, captioned with the export settings description.
    ''' </summary>
    Public Class StationExportsDisplayTask
      Inherits SchedulingTask
      Private _Settings As IStationExportSettings
      Public Property Settings As IStationExportSettings
        Get
          Return Me._Settings
        End Get
        Set(value As IStationExportSettings)
          Me._Settings = value
        End Set
      End Property

      ''' <summary>
      ''' Plain fields with no change notification, holding the exporter and the export result for
      ''' this row.
      ''' </summary>
      Friend Exporter As StationExportBase
      Public ExportResult As BooleanResult

      Public Sub New()
      End Sub

      Public Sub New(exportSettings As IStationExportSettings, isActive As Boolean)
        ' A Nothing settings object gives a Nothing caption, as in CategoryDisplayTask.
        MyBase.New(Nothing, exportSettings?.Description, True, True)
        Me.Settings = exportSettings
        Me.IsActive = isActive
      End Sub

      ''' <summary>
      ''' Shows the caption when the row is displayed as text.
      ''' </summary>
      Public Overrides Function ToString() As String
        Return Me.Caption
      End Function
    End Class

#End Region

  End Class

End Namespace
