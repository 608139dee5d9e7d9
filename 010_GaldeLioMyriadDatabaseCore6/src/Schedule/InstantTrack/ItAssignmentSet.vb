' Loads and maintains a station's hour-by-hour assignments, where each hour is linked to an
' ItAssignmentItem chosen from the station's presets. ReadFromDatabase first rebuilds the list of
' available presets, then refills HourAssignments from storage. During that refill, each loaded
' assignment is swapped for the matching shared item from the available list.
' SetDefaultHourAssignment and GetHourAssignment pass every hour through the same normalisation
' first, so that reads and writes agree on the key.
Imports System.ComponentModel
Imports GaldeLio.Common6

Namespace Schedule.InstantTrack
Friend Class ItAssignmentSet
    Implements INotifyPropertyChanged

#Region "Property Changed"

    ''' <summary>
    ''' Occurs when a property value changes. Use NotifyPropertyChanged(propertyName) in the property-setter of a bindable property in order to raise this event.
    ''' </summary>
    Public Event PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Raises the PropertyChanged event.
    ''' </summary>
    ''' <param name="propName">The name of the bindable property that changed (provided automatically using the CallerMemberName attribute).</param>
    Protected Friend Sub NotifyPropertyChanged(<System.Runtime.CompilerServices.CallerMemberName> Optional propName As String = Nothing)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

#End Region

#Region "Primary Key"

    ''' <summary>
    ''' Both reading methods return False without doing anything while this is Nothing.
    ''' </summary>
    Dim _MyriadDatabase As MyriadDatabase
    Public Property MyriadDatabase As MyriadDatabase
        Get
            Return _MyriadDatabase
        End Get
        Set(value As MyriadDatabase)
            ' While the stored database is Nothing, any assignment raises the change event.
            If _MyriadDatabase IsNot Nothing AndAlso _MyriadDatabase.Equals(value) Then Exit Property
            _MyriadDatabase = value
            NotifyPropertyChanged()
        End Set
    End Property

    Dim _Station As StationInfo
    Public ReadOnly Property Station As StationInfo
        Get
            Return _Station
        End Get
    End Property

#End Region

#Region "Constructors"

    Sub New(database As MyriadDatabase, station As StationInfo)
        MyBase.New()
        Me.MyriadDatabase = database
        ' Station is read-only, so the field is set directly and no change event fires. The
        ' reading methods dereference it, so a Nothing station fails once a database is present.
        _Station = station
    End Sub

#End Region

#Region "Assignment Set Methods"

    Public Function ReadFromDatabase(silentMode As Boolean) As Boolean
        If _MyriadDatabase Is Nothing Then Return False
        ' Must run first, because the loop below resolves loaded assignments against the list this
        ' call rebuilds.
        ReadAvailableAssignmentsFromDatabase(silentMode)

        Dim hourAssignmentList = ItLegacyStorage.ReadScheduleAssignments(_MyriadDatabase, Me.Station.FamilyStationId, silentMode)
        ' The collection is cleared and refilled rather than replaced, so bound views keep the
        ' same instance and see the change.
        HourAssignments.Clear()
        If hourAssignmentList IsNot Nothing AndAlso hourAssignmentList.Count > 0 Then
            For Each assignment In hourAssignmentList
                If _AvailableAssignments IsNot Nothing Then
                    ' Matches on ItemType and Reference. Hours that use the same preset then share
                    ' one ItAssignmentItem instance, and an hour with no match keeps the item it
                    ' was loaded with.
                    Dim resolvedAssignment = _AvailableAssignments.Where(Function(a) (a.ItemType = assignment.Assignment.ItemType) AndAlso (a.Reference = assignment.Assignment.Reference)).FirstOrDefault
                    If resolvedAssignment IsNot Nothing Then assignment.Assignment = resolvedAssignment
                End If
                HourAssignments.Add(assignment)
            Next
        End If

        Return True
    End Function

    Dim _AvailableAssignments As List(Of ItAssignmentItem)
    Public Function ReadAvailableAssignmentsFromDatabase(silentMode As Boolean) As Boolean
        If _MyriadDatabase Is Nothing Then Return False

        Dim availablePresetList = ItLegacyStorage.ReadPresets(_MyriadDatabase.ScheduleStorage, Me.Station.FamilyStationId, silentMode)
        Dim assignments As New List(Of ItAssignmentItem)
        If availablePresetList IsNot Nothing AndAlso availablePresetList.Count > 0 Then
            ' Only presets are offered. Caption and Reference both take the preset name, which is
            ' why Reference serves as the lookup key above.
            assignments.AddRange(availablePresetList.Select(Function(p) New ItAssignmentItem With {.ItemType = ItAssignmentItem.ItemTypeEnum.Preset, .Caption = p.PresetName, .Reference = p.PresetName, .HourMode = p.Settings.HourMode}))
        End If
        ' Replaced wholesale. When no presets are found it becomes an empty list, not Nothing.
        _AvailableAssignments = assignments

        Return True
    End Function

    Dim _HourAssignments As New ObjectModel.ObservableCollection(Of ItScheduleAssignment)
    Public ReadOnly Property HourAssignments As ObjectModel.ObservableCollection(Of ItScheduleAssignment)
        Get
            Return _HourAssignments
        End Get
    End Property

    Public Sub SetDefaultHourAssignment(hourDateTime As Date, newAssignment As ItAssignmentItem)
        ' Normalised the same way as in GetHourAssignment, so the time stored here is the one a
        ' later lookup searches for.
        hourDateTime = Storage.ConvertHourDateTimeToDefaultBaseHourDateTime(hourDateTime)
        Dim hourAssignment = HourAssignments.FirstOrDefault(Function(f) f.HourDateTimeUtc = hourDateTime)
        ' An existing hour is updated in place, which keeps at most one entry per normalised hour
        ' when entries are added through this method.
        If hourAssignment IsNot Nothing Then
            hourAssignment.Assignment = newAssignment
            Exit Sub
        End If
        Dim newHourAssignment = New ItScheduleAssignment(Station.FamilyStationId, hourDateTime, newAssignment)
        HourAssignments.Add(newHourAssignment)
    End Sub

    Public Function GetHourAssignment(hourDateTime As Date) As ItScheduleAssignment
        hourDateTime = Storage.ConvertHourDateTimeToDefaultBaseHourDateTime(hourDateTime)
        ' Returns Nothing when no entry exists for the normalised hour.
        Dim hourAssignment = HourAssignments.Where(Function(f) f.HourDateTimeUtc = hourDateTime).FirstOrDefault
        Return hourAssignment
    End Function

#End Region

End Class
End Namespace
