' Holds one station's editable clock assignment set and keeps a bound UI in step with it. Callers
' build it with the databases, station, user and set reference, then call ReadFromDatabaseAsync,
' which loads the available clocks, the stored set and the station enabler code at the same time
' and raises HourAssignmentAdded for each loaded item. The edit methods convert every hour to its
' default base hour before matching items, mark the set as edited and raise an added, changed or
' removed event, so listeners can redraw single hours. The available clock list feeds a filtered
' list that is rebuilt whenever the list or the filter text changes, and SaveAssignmentSetAsync
' writes the set back through the schedule storage.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadDatabaseCore6.Stations

Namespace Schedule
	
	Public Class AssignmentViewModel
		Implements INotifyPropertyChanged

		'''<Summary>INotifyPropertyChanged interface</Summary>
		Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged
		''' <summary>
		''' Every setter in the class calls this only after the stored value has changed, so
		''' bindings are not refreshed for equal values.
		''' </summary>
		Protected Friend Sub NotifyPropertyChanged(propName As String)
			RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
		End Sub

		Private _MyriadDatabase As MyriadDatabase
		Public Property MyriadDatabase As MyriadDatabase
			Get
				Return _MyriadDatabase
			End Get
			Set(value As MyriadDatabase)
				' A field that is still Nothing always counts as a change, so the first assignment
				' notifies even when the value is Nothing.
				If _MyriadDatabase Is Nothing OrElse Not _MyriadDatabase.Equals(value) Then
					_MyriadDatabase = value
					NotifyPropertyChanged("MyriadDatabase")
				End If
			End Set
		End Property

		Private ReadOnly _Station As StationInfo
		Public ReadOnly Property Station As StationInfo
			Get
				Return _Station
			End Get
		End Property

		''' <summary>
		''' Set only by the constructor, from the database's lookup for the station; it stays 0 when
		''' the database or station is missing.
		''' </summary>
		Private _AttributesStationId As Integer
		Public Property AttributesStationId As Integer
			Get
				Return _AttributesStationId
			End Get
			Private Set(value As Integer)
				If Not _AttributesStationId.Equals(value) Then
					_AttributesStationId = value
					NotifyPropertyChanged("AttributesStationId")
				End If
			End Set
		End Property

		Private _SchedulePlusFeaturesEnabled As Boolean

		Public Property SchedulePlusFeaturesEnabled As Boolean
			Get
				Return _SchedulePlusFeaturesEnabled
			End Get
			Set(value As Boolean)
				If Not _SchedulePlusFeaturesEnabled.Equals(value) Then
					_SchedulePlusFeaturesEnabled = value
					NotifyPropertyChanged("SchedulePlusFeaturesEnabled")
				End If
			End Set
		End Property

		Private _CurrentUser As MyriadUser
		Public Property CurrentUser As MyriadUser
			Get
				Return _CurrentUser
			End Get
			Set(value As MyriadUser)
				If _CurrentUser Is Nothing OrElse Not _CurrentUser.Equals(value) Then
					_CurrentUser = value
					NotifyPropertyChanged("CurrentUser")
				End If
			End Set
		End Property

		Private _DirectoryDatabase As DirectoryDatabase
		Public Property DirectoryDatabase As DirectoryDatabase
			Get
				Return _DirectoryDatabase
			End Get
			Set(value As DirectoryDatabase)
				If _DirectoryDatabase Is Nothing OrElse Not _DirectoryDatabase.Equals(value) Then
					_DirectoryDatabase = value
					NotifyPropertyChanged("DirectoryDatabase")
				End If
			End Set
		End Property

		''' <summary>
		''' A negative value makes ReadFromDatabaseAsync skip reading a stored set and work on the
		''' in-memory set instead.
		''' </summary>
		Private _SetReference As Integer
		Public Property SetReference As Integer
			Get
				Return _SetReference
			End Get
			Set(value As Integer)
				If Not _SetReference.Equals(value) Then
					_SetReference = value
					NotifyPropertyChanged("SetReference")
				End If
			End Set
		End Property

		''' <summary>
		''' Values go through the property setters, so each raises PropertyChanged. The station goes
		''' straight into its read-only field. The initial empty set is then replaced by one
		''' carrying the station's family id, null-propagated when station is Nothing, and the given
		''' set reference.
		''' </summary>
		Public Sub New(database As MyriadDatabase, station As StationInfo, currentUser As MyriadUser, directoryDatabase As DirectoryDatabase, setReference As Integer)
			Me.MyriadDatabase = database
			_Station = station
			Me.SetReference = setReference
			Me.CurrentUser = currentUser
			Me.DirectoryDatabase = directoryDatabase

			If database IsNot Nothing AndAlso station IsNot Nothing Then
				Me.AttributesStationId = database.GetStationAttributesId(station.StationId)
			End If

			ClockAssignmentSet = New ClockAssignmentSet With {
				.StationId = station?.FamilyStationId,
				.SetReference = setReference
			}
		End Sub

		Private _IsLoading As Boolean
		Public Property IsLoading As Boolean
			Get
				Return _IsLoading
			End Get
			Set(value As Boolean)
				If Not _IsLoading.Equals(value) Then
					_IsLoading = value
					NotifyPropertyChanged("IsLoading")
				End If
			End Set
		End Property

		''' <summary>
		''' Starts as an empty set so the setter's Equals call always has an object to call on.
		''' </summary>
		Private _ClockAssignmentSet As New ClockAssignmentSet
		Public Property ClockAssignmentSet As ClockAssignmentSet
			Get
				Return _ClockAssignmentSet
			End Get
			Set(value As ClockAssignmentSet)
				If Not _ClockAssignmentSet.Equals(value) Then
					_ClockAssignmentSet = value
					NotifyPropertyChanged("ClockAssignmentSet")
				End If
			End Set
		End Property

		''' <summary>
		''' Items are matched on the converted hour, so any two dates that convert to the same base
		''' hour update the same item. New items are built with 0 as their first constructor
		''' argument.
		''' </summary>
		Public Sub SetDefaultHourAssignment(ByVal hourDateTime As Date, ByVal newInfo As ClockInfo)

			' hourDateTime must be converted to base hour before we compare
			hourDateTime = Storage.ConvertHourDateTimeToDefaultBaseHourDateTime(hourDateTime)

			' Is there an assignment present for this item?
			Dim item As ClockAssignmentItem = Me.ClockAssignmentSet.ClockAssignmentItems.FirstOrDefault(Function(f) f.HourDateTimeUtc = hourDateTime)

			' An existing item is updated in place and announced as changed. Otherwise a new item
			' is appended and announced as added. Both paths flag the set as edited.
			If item IsNot Nothing Then

				' Assignment exists, change it
				item.ClockInfo = newInfo
				Me.ClockAssignmentSet.IsEdited = True
				RaiseEvent HourAssignmentChanged(Me, item)
			Else

				' It does not exist, create it
				Dim newItem As New ClockAssignmentItem(0, hourDateTime, newInfo)

				Me.ClockAssignmentSet.ClockAssignmentItems.Add(newItem)
				Me.ClockAssignmentSet.IsEdited = True
				RaiseEvent HourAssignmentAdded(Me, newItem)

			End If

		End Sub

		Public Sub MoveDefaultHourAssignment(originalHourDateTime As Date, newHourDateTime As Date)

			' Convert both to base hour
			originalHourDateTime = Storage.ConvertHourDateTimeToDefaultBaseHourDateTime(originalHourDateTime)
			newHourDateTime = Storage.ConvertHourDateTimeToDefaultBaseHourDateTime(newHourDateTime)

			' Do nothing if they're the same
			If originalHourDateTime.Equals(newHourDateTime) = False Then

				' First, remove the destination if it exists
				RemoveDefaultHourAssignment(newHourDateTime)

				' Now, look for the item at real original location and save it
				Dim item As ClockAssignmentItem = Me.ClockAssignmentSet.ClockAssignmentItems.FirstOrDefault(Function(f) f.HourDateTimeUtc = originalHourDateTime)

				If item IsNot Nothing Then
					' Set the converted new time
					item.HourDateTimeUtc = newHourDateTime
					Me.ClockAssignmentSet.IsEdited = True
					RaiseEvent HourAssignmentChanged(Me, item)
				End If
			End If

		End Sub

		Public Sub RemoveDefaultHourAssignment(ByVal hourDateTime As Date)

			' hourDateTime must be converted to base hour before we compare
			hourDateTime = Storage.ConvertHourDateTimeToDefaultBaseHourDateTime(hourDateTime)

			' Only the first item at the base hour is removed. The event fires only when the
			' collection reports a removal, and it carries the converted hour, not the caller's
			' value.
			Dim item As ClockAssignmentItem = Me.ClockAssignmentSet.ClockAssignmentItems.Where(
												 Function(f) f.HourDateTimeUtc = hourDateTime).FirstOrDefault

			If item IsNot Nothing AndAlso Me.ClockAssignmentSet.ClockAssignmentItems.Remove(item) Then

				Dim hour As Integer = hourDateTime.Hour
				Dim day As Integer = hourDateTime.Day - 1

				Me.ClockAssignmentSet.IsEdited = True

				RaiseEvent HourAssignmentRemoved(Me, hourDateTime)
			End If

		End Sub

		''' <summary>
		''' The removed event passes the hour rather than the item, because the item has already
		''' left the collection.
		''' </summary>
		Public Event HourAssignmentRemoved As Action(Of AssignmentViewModel, DateTime)
		Public Event HourAssignmentChanged As Action(Of AssignmentViewModel, ClockAssignmentItem)
		Public Event HourAssignmentAdded As Action(Of AssignmentViewModel, ClockAssignmentItem)

		''' <summary>
		''' Runs the day fill for day indices 0 to 6 at hour 0, so every hour of the seven days that
		''' is empty or holds clock reference 0 gets the given clock. A Nothing clock does nothing.
		''' </summary>
		Public Sub FillEmptyAssigmentsWithAssignment(item As ClockInfo)

			If item IsNot Nothing Then

				For i As Integer = 1 To 7

					FillRestOfDayWithAssignment(Storage.GetHourDateTimeFromDayAndHour(i - 1, 0), item)

				Next

			End If

		End Sub

		Public Sub FillRestOfDayWithAssignment(ByVal hourDateTime As Date, item As ClockInfo)

			If item IsNot Nothing Then

				hourDateTime = Storage.ConvertHourDateTimeToDefaultBaseHourDateTime(hourDateTime)

				Dim dayDate As Date = hourDateTime.Date
				' The day's items are copied once. Items added during the loop are not in the
				' copy, which is harmless because each hour is visited once.
				Dim assignments As List(Of ClockAssignmentItem) = Me.ClockAssignmentSet.ClockAssignmentItems.Where(
																	  Function(h) h.HourDateTimeUtc.Date = dayDate).ToList

				' All 24 hours of the date are checked, whatever hour was passed in. Example: with
				' items at 00:00 and 05:00, where 05:00 has reference 0, hours 1 to 4 and 6 to 23
				' get new items, 05:00 is overwritten and 00:00 is kept.
				For i As Integer = 0 To 23

					Dim hour As Integer = i
					Dim assignment As ClockAssignmentItem = assignments.FirstOrDefault(Function(h) h.HourDateTimeUtc.Hour = hour)

					If assignment Is Nothing OrElse assignment.ClockReference = 0 Then

						SetDefaultHourAssignment(dayDate.AddHours(hour), item)

					End If

				Next

			End If

		End Sub

		Private _AvailableClockInfos As ObservableCollection(Of ClockInfo)
		Public Property AvailableClockInfos As ObservableCollection(Of ClockInfo)
			Get
				Return _AvailableClockInfos
			End Get
			Set(value As ObservableCollection(Of ClockInfo))
				If _AvailableClockInfos Is Nothing OrElse Not _AvailableClockInfos.Equals(value) Then
					_AvailableClockInfos = value
					NotifyPropertyChanged("AvailableClockInfos")
					' Replacing the available list also rebuilds the filtered list against the
					' current filter text.
					UpdateFilteredClockInfos()
				End If
			End Set
		End Property

		Private _FilteredClockInfos As ObservableCollection(Of ClockInfo)
		Public Property FilteredClockInfos As ObservableCollection(Of ClockInfo)
			Get
				Return _FilteredClockInfos
			End Get
			Set(value As ObservableCollection(Of ClockInfo))
				If _FilteredClockInfos Is Nothing OrElse Not _FilteredClockInfos.Equals(value) Then
					_FilteredClockInfos = value
					NotifyPropertyChanged("FilteredClockInfos")
				End If
			End Set
		End Property

		Private _FilterClockInfosString As String

		Public Property FilterClockInfosString As String
			Get
				Return _FilterClockInfosString
			End Get
			Set(value As String)
				If _FilterClockInfosString Is Nothing OrElse Not _FilterClockInfosString.Equals(value) Then
					_FilterClockInfosString = value
					NotifyPropertyChanged("FilterClockInfosString")
					UpdateFilteredClockInfos()
				End If
			End Set
		End Property

		''' <summary>
		''' With blank filter text, the filtered list is the same instance as the available list,
		''' unsorted. Otherwise a new collection holds the clocks whose names contain the text,
		''' ignoring case, ordered by name. For example, "news" matches both "Evening News" and
		''' "NEWSROOM".
		''' </summary>
		Private Sub UpdateFilteredClockInfos()
			If String.IsNullOrWhiteSpace(_FilterClockInfosString) Or AvailableClockInfos Is Nothing Then
				FilteredClockInfos = AvailableClockInfos
			Else
				FilteredClockInfos = New ObservableCollection(Of ClockInfo)(From match In AvailableClockInfos
																			Where match.ClockName.IndexOf(_FilterClockInfosString, StringComparison.InvariantCultureIgnoreCase) >= 0
																			Order By match.ClockName)
			End If
		End Sub

		''' <summary>
		''' Relinks each item to the clock with the same reference in the current available list,
		''' which must not be Nothing. Items with no clock, or whose clock is no longer listed, are
		''' removed by their hour. The loop runs over a copy because removal changes the collection.
		''' </summary>
		Public Sub UpdateHourAssignmentsFromAvailableAssignments()

			For Each item As ClockAssignmentItem In Me.ClockAssignmentSet.ClockAssignmentItems.ToList

				Dim ci As ClockInfo = AvailableClockInfos.FirstOrDefault(Function(f) item.ClockInfo IsNot Nothing AndAlso f.ClockReference = item.ClockInfo?.ClockReference)

				If ci Is Nothing Then
					' Remove this assignment
					RemoveDefaultHourAssignment(item.HourDateTimeUtc)
				Else
					item.ClockInfo = ci

					Dim hour As Integer = item.HourDateTimeUtc.Hour
					Dim day As Integer = item.HourDateTimeUtc.Day - 1

					RaiseEvent HourAssignmentChanged(Me, item)
				End If

			Next

		End Sub

		''' <summary>
		''' Gives every item that uses this clock reference the passed object and announces each one
		''' as changed. Both info and each item's ClockInfo are dereferenced.
		''' </summary>
		Public Sub UpdateHourAssignmentsFromAssignment(info As ClockInfo)

			Dim assignments As List(Of ClockAssignmentItem) = Me.ClockAssignmentSet.ClockAssignmentItems.Where(
																 Function(f) f.ClockInfo.ClockReference = info.ClockReference).ToList

			For Each item As ClockAssignmentItem In assignments

				item.ClockInfo = info
				RaiseEvent HourAssignmentChanged(Me, item)

			Next

		End Sub

		''' <summary>
		''' Returns False before any loading when there is no database. Otherwise it sets IsLoading
		''' and yields, so the caller regains control before the three reads start. Station must not
		''' be Nothing.
		''' </summary>
		Public Async Function ReadFromDatabaseAsync(silentMode As Boolean) As Task(Of Boolean)

			If _MyriadDatabase Is Nothing Then
				Return False
			End If

			Me.IsLoading = True

			Await Task.Yield

			Dim availableClocksTask As Task(Of Boolean) = ReadAvailableClocksFromDatabaseAsync(silentMode)

			' The name is captured before the set can be replaced, so a name already typed in
			' survives when storage returns an unsaved set.
			Dim setName As String = Me.ClockAssignmentSet?.SetName
			' A negative SetReference skips the read by using an already completed task with a
			' Nothing result.
			Dim assignmentSetTask As Task(Of ClockAssignmentSet) = If(Me.SetReference < 0, Task.FromResult(Of ClockAssignmentSet)(Nothing),
															_MyriadDatabase.ScheduleStorage.ReadClockAssignmentSetAsync(Me.SetReference, Me.Station.FamilyStationId, silentMode))

			Dim enablerCodeTask As Task(Of StationEnablerCodeInfo) = Me.MyriadDatabase.ReadStationEnablerCodeAsync(Me.Station.FamilyStationId, False, False, False)

			Await Task.WhenAll(New Task() {availableClocksTask, assignmentSetTask, enablerCodeTask})

			' The SchedulePlus flag changes only when an enabler code came back; otherwise the
			' earlier value stays.
			If enablerCodeTask.IsCompleted AndAlso enablerCodeTask.Result IsNot Nothing Then
				Me.SchedulePlusFeaturesEnabled = enablerCodeTask.Result.SchedulePlus
			End If

			If Me.SetReference >= 0 AndAlso assignmentSetTask IsNot Nothing AndAlso assignmentSetTask?.Result IsNot Nothing Then
				' Fix info from storage
				If assignmentSetTask.Result.SetReference = 0 Then
					assignmentSetTask.Result.StationId = Me.Station.FamilyStationId
					If setName > "" Then
						assignmentSetTask.Result.SetName = setName
					End If
				End If

				' Fix info from storage
				For Each hcl As ClockAssignmentItem In assignmentSetTask.Result.ClockAssignmentItems

					' Each item's clock is swapped for the matching object from the available
					' list, or Nothing when none matches, so items share instances with the list.
					If Me.AvailableClockInfos IsNot Nothing Then
						Dim hci As ClockInfo = Me.AvailableClockInfos.Where(
						Function(f)
							Return f.ClockReference = hcl.ClockInfo.ClockReference
						End Function).FirstOrDefault
						hcl.ClockInfo = hci
					End If


					' Added events fire before the property is swapped below, so a listener that
					' reads ClockAssignmentSet during an event still sees the old set.
					RaiseEvent HourAssignmentAdded(Me, hcl)


				Next

				Me.ClockAssignmentSet = assignmentSetTask.Result
			ElseIf Me.ClockAssignmentSet.ClockAssignmentItems IsNot Nothing Then

				' Fix info from storage
				For Each hcl As ClockAssignmentItem In Me.ClockAssignmentSet.ClockAssignmentItems

					' With no stored set to use, the items already in memory are relinked the same
					' way and announced again.
					If Me.AvailableClockInfos IsNot Nothing Then
						Dim hci As ClockInfo = Me.AvailableClockInfos.Where(
						Function(f)
							Return f.ClockReference = hcl.ClockInfo.ClockReference
						End Function).FirstOrDefault
						hcl.ClockInfo = hci
					End If

					RaiseEvent HourAssignmentAdded(Me, hcl)

				Next

			End If

			Me.IsLoading = False

			Return True

		End Function

		''' <summary>
		''' Returns False only when there is no database. A Nothing or empty result still yields an
		''' empty collection, so filtering and lookups always get a list. Assigning it also rebuilds
		''' the filtered list.
		''' </summary>
		Public Async Function ReadAvailableClocksFromDatabaseAsync(silentMode As Boolean) As Task(Of Boolean)

			If _MyriadDatabase Is Nothing Then
				Return False
			End If

			Dim clockInfosList As List(Of ClockInfo) = Await _MyriadDatabase.ScheduleStorage.ReadClockInfosAsync(Me.Station.FamilyStationId, False, silentMode)

			Dim clockInfosAvailable As ObservableCollection(Of ClockInfo) = New ObservableCollection(Of ClockInfo)()

			If (clockInfosList IsNot Nothing) AndAlso clockInfosList.Count > 0 Then
				clockInfosAvailable.AddRange(clockInfosList)
			End If

			Me.AvailableClockInfos = clockInfosAvailable

			Return True

		End Function

		''' <summary>
		''' Returns False only when there is no set to write. After a write, it returns True
		''' whatever the write reports; the outcome appears only in the message box.
		''' </summary>
		Public Async Function SaveAssignmentSetAsync(silentMode As Boolean) As Task(Of Boolean)

			___BRDebug.EnterMethod2(DebugMode.Database, "", "SaveAssignmentSetAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\Schedule\AssignmentViewModel.vb", 245)

			If Me.ClockAssignmentSet Is Nothing Then
				___BRDebug.ExitMethod2(DebugMode.Database, "No Clock assignment Set object", "SaveAssignmentSetAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\Schedule\AssignmentViewModel.vb", 248)
				Return False
			End If

			Dim db As Storage = _MyriadDatabase.ScheduleStorage

			'Clock Set Name is often not given a default anymore
			If String.IsNullOrWhiteSpace(Me.ClockAssignmentSet.ElementName) AndAlso Me.ClockAssignmentSet.ElementReference = 0 Then
				Me.ClockAssignmentSet.SetName = "Default Clock Assignment Set"
			End If

			Dim result As BooleanResult = Await db.WriteClockAssignmentSetAsync(Me.ClockAssignmentSet, Storage.WriteFlags.None)

			If silentMode = False Then
				' A Nothing result or an empty message compares as not greater than "", so no box
				' appears in that case.
				If result?.FailOrExceptionMessage > "" Then
					MessageBox.Show($"{result.FailOrExceptionMessage()}",
									GetApplicationTitle(),
									MessageBoxButton.OK,
									MessageBoxImage.Warning)
				End If
			End If

			___BRDebug.ExitMethod2(DebugMode.Database, "", "SaveAssignmentSetAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\Schedule\AssignmentViewModel.vb", 289)

			Return True

		End Function

	End Class

End Namespace
