' Holds one station's voice-track sharing state as a bindable item for the segue editor, raising
' PropertyChanged whenever a setter stores a value so bound views refresh. Setting
' VtSharedWithStations also announces the derived VtSharedWithStationsSummary text, which is
' rebuilt from the list on every read rather than cached.
Imports System.ComponentModel


Namespace SegueEditor

	Public Class MultiStationVtStationItem
		Implements INotifyPropertyChanged

		Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

		''' <summary>
		''' Protected Friend lets derived classes and code in the same assembly raise notifications
		''' for any property name, including computed ones.
		''' </summary>
		Protected Friend Sub NotifyPropertyChanged(propName As String)
			RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
		End Sub

		'-----------[StationInfo]--------------
		Private _StationInfo As StationInfoViewModel
		Public Property StationInfo As StationInfoViewModel
			Get
				Return _StationInfo
			End Get
			Set(value As StationInfoViewModel)
				' While the field is Nothing the setter assigns and notifies even when value is
				' also Nothing; after that, Equals decides whether anything changes.
				If _StationInfo Is Nothing OrElse Not _StationInfo.Equals(value) Then
					_StationInfo = value
					NotifyPropertyChanged("StationInfo")
				End If

			End Set
		End Property
		'-----------[VtSharedWithStations]--------------
		Private _VtSharedWithStations As List(Of StationInfoViewModel)
		Public Property VtSharedWithStations As List(Of StationInfoViewModel)
			Get
				Return _VtSharedWithStations
			End Get
			Set(value As List(Of StationInfoViewModel))
				' List(Of T).Equals compares references, so editing the same list in place and
				' assigning it back raises nothing; only a different list instance triggers the
				' notifications.
				If _VtSharedWithStations Is Nothing OrElse Not _VtSharedWithStations.Equals(value) Then
					_VtSharedWithStations = value
					NotifyPropertyChanged("VtSharedWithStations")
					' The summary has no setter of its own, so its binding must be told here
					' whenever the list it reads changes.
					NotifyPropertyChanged("VtSharedWithStationsSummary")
				End If
			End Set
		End Property
		Public ReadOnly Property VtSharedWithStationsSummary As String
			Get
				' Returns Nothing, not an empty string, when there are no sharing stations.
				If _VtSharedWithStations Is Nothing OrElse _VtSharedWithStations.Count = 0 Then Return Nothing
				' With stations A and B the result is this header, a blank line, "- A", "- B", a
				' blank line, then the click prompt.
				Dim str As String = "This Station is sharing the same Voice Track as these other stations:" & Environment.NewLine & Environment.NewLine
				For Each vtSharedWithStation As StationInfoViewModel In VtSharedWithStations
					str &= "- " & vtSharedWithStation.Model.StationName & Environment.NewLine
				Next
				str &= Environment.NewLine
				str &= "Click to share with more Stations"
				Return str
			End Get
		End Property
		'-----------[VtSharedReference]--------------
		Private _VtSharedReference As String
		Public Property VtSharedReference As String
			Get
				Return _VtSharedReference
			End Get
			Set( value As String)
				If _VtSharedReference Is Nothing OrElse Not _VtSharedReference.Equals(value) Then
					_VtSharedReference = value
					NotifyPropertyChanged("VtSharedReference")
				End If
			End Set
		End Property
		'-----------[VoiceTrackMediaId]--------------
		Private _VoiceTrackMediaId As Integer?
		Public Property VoiceTrackMediaId As Integer?
			Get
				Return _VoiceTrackMediaId
			End Get
			Set(value As Integer?)
				' Nullable Equals compares values, so assigning 5 over 5 raises nothing, while any
				' assignment over Nothing always notifies.
				If _VoiceTrackMediaId Is Nothing OrElse Not _VoiceTrackMediaId.Equals(value) Then
					_VoiceTrackMediaId = value
					NotifyPropertyChanged("VoiceTrackMediaId")
				End If
			End Set
		End Property

		'-----------[HasVoiceTrackWithLength]--------------
		Private _HasVoiceTrackWithLength As Boolean
		Public Property HasVoiceTrackWithLength As Boolean
			Get
				Return _HasVoiceTrackWithLength
			End Get
			Set(value As Boolean)
				' Boolean fields start False, so an initial assignment of False raises no
				' notification.
				If Not _HasVoiceTrackWithLength.Equals(value) Then
					_HasVoiceTrackWithLength = value
					NotifyPropertyChanged("HasVoiceTrackWithLength")
				End If
			End Set
		End Property
		'-----------[IsSelected]--------------
		Private _IsSelected As Boolean
		Public Property IsSelected As Boolean
			Get
				Return _IsSelected
			End Get
			Set(value As Boolean)
				If Not _IsSelected.Equals(value) Then
					_IsSelected = value
					NotifyPropertyChanged("IsSelected")
				End If
			End Set
		End Property
	End Class

End Namespace
