' Holds the observable playback state of one media player and turns raw position reports into
' display values. A player passes its raw position to SetPlayedPositions. That method stores the
' actual values and derives times and percentages relative to either the whole item's MediaLength
' or the chosen MediaSegmentToPlay. It then works out the CurrentSection around intro and extro
' and raises PositionChangedEvent. Property setters announce changes through PropertyChanged, and
' status, item, section and extro changes also raise typed events. Setting Status to Closed resets
' the other state in a fixed order, and the nested PlayerEventArgs and enums describe player
' actions whose status values match StatusEnum.
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports GaldeLio.Common6
Imports GaldeLio.MyriadMediaEngineCore6.My.Resources

''' <summary>
''' All events here are raised synchronously on whichever thread calls the setter or
''' SetPlayedPositions, so their handlers run before that call returns.
''' </summary>
Public Class MediaPlayerState
	Implements INotifyPropertyChanged

	Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

	''' <summary>
	''' Called once per affected name, so one field change can also announce the read-only
	''' properties derived from it, as PlayRate does for HasPlayRate, IsPlayRateShrink and
	''' StretchPercentCaption.
	''' </summary>
	Private Sub NotifyPropertyChanged(propName As String)
		RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
	End Sub

	Public Event MediaItemChangeEvent(sender As MediaPlayerState, newMediaItem As MediaItem)   ' Used to get over threads
	''' <summary>
	''' Declared WithEvents so that _MediaItem_PropertyChanged follows whichever item is assigned;
	''' assigning a new item unhooks the handler from the old one.
	''' </summary>
	Private WithEvents _MediaItem As MediaItem
	Public Property MediaItem As MediaItem
		Get
			Return _MediaItem
		End Get
		Set(value As MediaItem)

			' When no item is held the assignment always goes through, so setting Nothing over
			' Nothing still raises both notifications and MediaItemChangeEvent; otherwise Equals
			' on the held item decides. HasContent is announced here because it is derived from
			' this field.
			If _MediaItem Is Nothing OrElse Not _MediaItem.Equals(value) Then
				_MediaItem = value
				NotifyPropertyChanged(NameOf(MediaItem))
				NotifyPropertyChanged(NameOf(HasContent))
				RaiseEvent MediaItemChangeEvent(Me, _MediaItem)
			End If

		End Set
	End Property

	''' <summary>
	''' Only ExtroOffset matters here. SetPlayedPositions places the extro at Extro.Start plus
	''' ExtroOffset, so a change re-runs it with the stored actual position, remaining time and
	''' percent, refreshing RemainingTimeToExtro, SectionPercentPlayed and CurrentSection before the
	''' next position report.
	''' </summary>
	Private Sub _MediaItem_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _MediaItem.PropertyChanged
		Select Case e.PropertyName
			Case "ExtroOffset"
				SetPlayedPositions(Me.PlayedTimeActual, Me.RemainingTimeActual, Me.OverallPercentPlayedActual)
		End Select
	End Sub

	Public Property PreservePitch As Boolean = True
	Private _PlayRate As Single = 1
	''' <summary>
	''' The incoming value goes through ModGeneral.ToRange with bounds 0.0001 and 2.0 before the
	''' comparison, so the equality test and the stored field use that result rather than the raw
	''' argument.
	''' </summary>
	Public Property PlayRate As Single
		Get
			Return _PlayRate
		End Get
		Set(value As Single)
			' Check for range limits
			value = ModGeneral.ToRange(value, 0.0001F, 2.0F)
			' end check
			If _PlayRate.Equals(value) = False Then
				_PlayRate = value
				NotifyPropertyChanged(NameOf(HasPlayRate))
				NotifyPropertyChanged(NameOf(IsPlayRateShrink))   ' faster
				NotifyPropertyChanged(NameOf(StretchPercentCaption))
				NotifyPropertyChanged(NameOf(PlayRate))
			End If
		End Set
	End Property

	''' <summary>
	''' For example, 1.25 gives True, while 0.8 and 1.0 give False.
	''' </summary>
	Public ReadOnly Property IsPlayRateShrink As Boolean
		Get
			Return _PlayRate > 1
		End Get
	End Property

	''' <summary>
	''' Exact Single comparison: the 1.0 written by the Closed reset counts as normal speed, while
	''' 1.0001 already counts as a rate change.
	''' </summary>
	Public ReadOnly Property HasPlayRate As Boolean
		Get
			Return _PlayRate <> 0.0F AndAlso _PlayRate <> 1.0F
		End Get
	End Property
	Public ReadOnly Property StretchPercentCaption As String
		Get
			' At normal speed this returns an empty string.
			If Not HasPlayRate Then Return ""

			Return MediaEngCoreShared.GetTimeStretchSummaryText(_PlayRate)
		End Get
	End Property

	''' <summary>
	''' Raised last in the Status setter, after the Closed reset and the property notifications, so
	''' its handlers see the final state.
	''' </summary>
	Public Event StatusChangeEvent(sender As MediaPlayerState, newStatus As StatusEnum)
	Private _Status As StatusEnum
	Public Property Status As StatusEnum
		Get
			Return _Status
		End Get
		Set(value As StatusEnum)
			' Assigning the current status again does nothing, so a repeated Closed does not redo
			' the reset.
			If value = _Status Then Exit Property

			' The field is written before the reset, so handlers of the PropertyChanged events
			' raised during the reset already read Closed through Status, IsPlaying and IsCued.
			_Status = value
			' Order matters: MediaItem becomes Nothing and PlayMode becomes PlayAll before
			' SetPlayedPositions runs. That call then takes its empty-item branch, zeroing the
			' reported values and setting CurrentSection to Empty. If PlayMode were still
			' PlaySegment after MediaSegmentToPlay is cleared, that call would read End from
			' Nothing.
			If _Status = MediaPlayerState.StatusEnum.Closed Then
				Me.MediaItem = Nothing
				Me.PlayRate = 1
				Me.PreservePitch = True
				Me.PlayMode = MediaPlayerState.PlayModeEnum.PlayAll
				Me.MediaSegmentToPlay = Nothing
				Me.MediaSegmentExtro = TimeSpan.Zero
				Me.ActiveLoop = Nothing
				' -1 is also the field's starting value, so the loop count returns to its initial
				' state.
				Me.ActiveLoopDoneCount = -1

				Me.ListPlaySummary = ""
				Me.MediaEndReached = False

				Me.SetPlayedPositions(TimeSpan.Zero, TimeSpan.Zero, 0)
			End If

			NotifyPropertyChanged(NameOf(Status))
			NotifyPropertyChanged(NameOf(IsPlaying))
			NotifyPropertyChanged(NameOf(IsCued))

			RaiseEvent StatusChangeEvent(Me, _Status)
		End Set
	End Property
	Private _MediaEndReached As Boolean
	Public Property MediaEndReached As Boolean
		Get
			Return Me._MediaEndReached
		End Get
		Set(value As Boolean)
			If _MediaEndReached.Equals(value) = True Then Exit Property
			_MediaEndReached = value
			NotifyPropertyChanged(NameOf(MediaEndReached))
		End Set
	End Property

	Private _ClosingInProgress As Boolean
	''' <summary>
	''' Only code in this assembly can mark a close in progress. While it is True,
	''' SetPlayedPositions still updates every value but raises no PositionChangedEvent.
	''' </summary>
	Public Property ClosingInProgress As Boolean
		Get
			Return _ClosingInProgress
		End Get
		Friend Set(value As Boolean)
			If _ClosingInProgress.Equals(value) = True Then Exit Property
			_ClosingInProgress = value
			NotifyPropertyChanged(NameOf(ClosingInProgress))
		End Set
	End Property

	''' <summary>
	''' Derived from _Status; the Status setter announces IsPlaying and IsCued on every real status
	''' change.
	''' </summary>
	Public ReadOnly Property IsPlaying As Boolean
		Get
			Return _Status = StatusEnum.Playing
		End Get
	End Property

	Public ReadOnly Property IsCued As Boolean
		Get
			Return _Status = StatusEnum.Cued
		End Get
	End Property

	Public ReadOnly Property HasContent As Boolean
		Get
			Return _MediaItem IsNot Nothing
		End Get
	End Property

	Private _PlayMode As PlayModeEnum = PlayModeEnum.PlayAll
	''' <summary>
	''' Only this assembly can switch modes. SetPlayedPositions reads this field to choose between
	''' segment-relative and item-relative reporting, and its PlaySegment branch reads
	''' MediaSegmentToPlay.
	''' </summary>
	Public Property PlayMode As PlayModeEnum
		Get
			Return _PlayMode
		End Get
		Friend Set(value As PlayModeEnum)
			If _PlayMode.Equals(value) = False Then
				_PlayMode = value
				NotifyPropertyChanged(NameOf(PlayMode))
			End If
		End Set
	End Property

	Private _MediaSegmentToPlay As MediaTiming
	Public Property MediaSegmentToPlay As MediaTiming
		Get
			Return _MediaSegmentToPlay
		End Get
		Set(value As MediaTiming)
			' With no segment held the assignment always goes through. MediaSegmentExtro is
			' derived from the new segment through MediaSinglePlayerBase.GetSegmentExtro, or set
			' to zero for Nothing. It is set before MediaSegmentToPlay is announced, so a listener
			' to that notification reads a matching extro.
			If _MediaSegmentToPlay Is Nothing OrElse _MediaSegmentToPlay.Equals(value) = False Then
				_MediaSegmentToPlay = value
				If _MediaSegmentToPlay IsNot Nothing Then
					Me.MediaSegmentExtro = MediaSinglePlayerBase.GetSegmentExtro(_MediaSegmentToPlay)
				Else
					Me.MediaSegmentExtro = TimeSpan.Zero
				End If
				NotifyPropertyChanged(NameOf(MediaSegmentToPlay))
			End If
		End Set
	End Property

	Private _MediaSegmentExtro As TimeSpan
	''' <summary>
	''' SetPlayedPositions compares this directly with the segment-relative PlayedTimeReported, so
	''' both are measured from the segment's Start.
	''' </summary>
	Public Property MediaSegmentExtro As TimeSpan
		Get
			Return _MediaSegmentExtro
		End Get
		Set(value As TimeSpan)
			If _MediaSegmentExtro.Equals(value) = False Then
				_MediaSegmentExtro = value
				NotifyPropertyChanged(NameOf(MediaSegmentExtro))
			End If
		End Set
	End Property

	Private _ListPlaySummary As String = ""
	Public Property ListPlaySummary As String
		Get
			Return _ListPlaySummary
		End Get
		Set(value As String)
			If _ListPlaySummary Is Nothing OrElse _ListPlaySummary.Equals(value) = False Then
				_ListPlaySummary = value
				NotifyPropertyChanged(NameOf(ListPlaySummary))
			End If
		End Set
	End Property

	Private _PlayedTimeActual As TimeSpan
	''' <summary>
	''' Actual values are the raw position exactly as passed to SetPlayedPositions; the Reported
	''' values are measured from MediaLength.Start, or from the segment's Start in segment mode.
	''' </summary>
	Public Property PlayedTimeActual As TimeSpan
		Get
			Return _PlayedTimeActual
		End Get
		Set(value As TimeSpan)
			If _PlayedTimeActual.Equals(value) = False Then
				_PlayedTimeActual = value
				NotifyPropertyChanged(NameOf(PlayedTimeActual))
			End If
		End Set
	End Property

	Private _PlayedTimeReported As TimeSpan
	Public Property PlayedTimeReported As TimeSpan
		Get
			Return _PlayedTimeReported
		End Get
		Set(value As TimeSpan)
			If _PlayedTimeReported.Equals(value) = False Then
				_PlayedTimeReported = value
				NotifyPropertyChanged(NameOf(PlayedTimeReported))
			End If
		End Set
	End Property

	Private _RemainingTimeActual As TimeSpan
	Public Property RemainingTimeActual As TimeSpan
		Get
			Return _RemainingTimeActual
		End Get
		Set(value As TimeSpan)
			If _RemainingTimeActual.Equals(value) = False Then
				_RemainingTimeActual = value
				NotifyPropertyChanged(NameOf(RemainingTimeActual))
			End If
		End Set
	End Property

	Private _RemainingTimeReported As TimeSpan
	Public Property RemainingTimeReported As TimeSpan
		Get
			Return _RemainingTimeReported
		End Get
		Set(value As TimeSpan)
			If _RemainingTimeReported.Equals(value) = False Then
				_RemainingTimeReported = value
				NotifyPropertyChanged(NameOf(RemainingTimeReported))
			End If
		End Set
	End Property

	Private _RemainingTimeToExtro As TimeSpan
	Public Property RemainingTimeToExtro As TimeSpan
		Get
			Return _RemainingTimeToExtro
		End Get
		Set(value As TimeSpan)
			If _RemainingTimeToExtro.Equals(value) = False Then
				_RemainingTimeToExtro = value
				NotifyPropertyChanged(NameOf(RemainingTimeToExtro))
			End If
		End Set
	End Property

	Private _SectionPercentPlayed As Double
	Public Property SectionPercentPlayed As Double
		Get
			Return _SectionPercentPlayed
		End Get
		Set(value As Double)
			If _SectionPercentPlayed.Equals(value) = False Then
				_SectionPercentPlayed = value
				NotifyPropertyChanged(NameOf(SectionPercentPlayed))
			End If
		End Set
	End Property

	Friend Event SeekPercentRequest(newPosition As Double)
	Private _OverallPercentPlayedReported As Double
	''' <summary>
	''' Besides PropertyChanged, a real change raises SeekPercentRequest with the new value, so
	''' writing this property from outside asks for a seek. That event is Friend, so only this
	''' assembly can handle it.
	''' </summary>
	Public Property OverallPercentPlayedReported As Double
		Get
			Return _OverallPercentPlayedReported
		End Get
		Set(value As Double)
			If _OverallPercentPlayedReported.Equals(value) = False Then
				_OverallPercentPlayedReported = value
				NotifyPropertyChanged(NameOf(OverallPercentPlayedReported))
				RaiseEvent SeekPercentRequest(value)
			End If
		End Set
	End Property

	Private _OverallPercentPlayedActual As Double
	Public Property OverallPercentPlayedActual As Double
		Get
			Return _OverallPercentPlayedActual
		End Get
		Set(value As Double)
			If _OverallPercentPlayedActual.Equals(value) = False Then
				_OverallPercentPlayedActual = value
				NotifyPropertyChanged(NameOf(OverallPercentPlayedActual))
			End If
		End Set
	End Property

	Public Event PositionChangedEvent(sender As MediaPlayerState)
	Private _SegmentEndReachedNotified As Boolean = False   ' Used so only fires once
	Public Event SegmentEndReachedEvent(sender As MediaPlayerState, playedTimeActual As TimeSpan)
	''' <summary>
	''' Converts one raw position into all derived state. Besides the player,
	''' _MediaItem_PropertyChanged, SetExtroOffset and the Closed reset call it again with stored
	''' values to recompute. CurrentSection is assigned only once, at the end, so
	''' CurrentSectionChangedEvent fires at most once per call.
	''' </summary>
	Public Sub SetPlayedPositions(playedTs As TimeSpan, remainTs As TimeSpan, percentPlayed As Double)
		' Notify any player state progress change.  Percentages are optional

		If Me._PlayMode = PlayModeEnum.PlaySegment Then
			' In segment mode, the first call at or past the segment End raises
			' SegmentEndReachedEvent and returns before anything is stored. Later calls at or past
			' End fall through and update normally, and a call before End re-arms the event.
			If playedTs >= Me._MediaSegmentToPlay.End Then
				If Me._SegmentEndReachedNotified = False Then
					Me._SegmentEndReachedNotified = True
					___BRDebug.Append($"MediaPlayerState - Raising SegmentEndReached Event {playedTs}")
					RaiseEvent SegmentEndReachedEvent(Me, playedTs)
					Exit Sub
				End If
			Else
				If Me._SegmentEndReachedNotified = True Then Me._SegmentEndReachedNotified = False
			End If
		End If

		Me.PlayedTimeActual = playedTs
		Me.RemainingTimeActual = remainTs
		Me.OverallPercentPlayedActual = percentPlayed

		' MainSection stays when no branch below picks another section, for example in segment
		' mode at a reported time of exactly zero.
		Dim newSection As CurrentSectionEnum = CurrentSectionEnum.MainSection

		If _MediaItem IsNot Nothing Then
			With _MediaItem
				If Me._PlayMode = PlayModeEnum.PlaySegment Then
					' Example with segment Start 30 s, Length 20 s and extro 15 s: playedTs 38 s
					' gives 8 s reported, 12 s remaining, 7 s to extro and 40 percent. Since 8 s
					' is above neither 15 s nor 10 s but is above 5 s, the section is
					' PreExtroFirstStage. A position before Start is clamped to 0 s reported.
					Dim offsetMs As Double = (playedTs - Me._MediaSegmentToPlay.Start).TotalSeconds
					Me.PlayedTimeReported = TimeSpan.FromSeconds(Math.Max(0, offsetMs))
					Me.RemainingTimeReported = Me._MediaSegmentToPlay.Length - Me._PlayedTimeReported
					If Me._PlayedTimeReported < Me._MediaSegmentExtro Then
						Me.RemainingTimeToExtro = Me._MediaSegmentExtro - Me._PlayedTimeReported
					Else
						Me.RemainingTimeToExtro = TimeSpan.Zero
					End If
					' The field is written directly and announced by hand, so position reports
					' never raise SeekPercentRequest. In segment mode SectionPercentPlayed is the
					' same figure.
					Me._OverallPercentPlayedReported = 100 * (Me._PlayedTimeReported.TotalSeconds / Me._MediaSegmentToPlay.Length.TotalSeconds)
					NotifyPropertyChanged(NameOf(OverallPercentPlayedReported))
					Me.SectionPercentPlayed = Me._OverallPercentPlayedReported

					' The thresholds count back from the extro: after it is PostExtro, within 5 s
					' before it is the second stage, and within 10 s is the first stage.
					If Me._PlayedTimeReported > Me._MediaSegmentExtro Then
						newSection = CurrentSectionEnum.PostExtro
					ElseIf Me._PlayedTimeReported > TimeSpan.Zero Then
						If Me._PlayedTimeReported > Me._MediaSegmentExtro - TimeSpan.FromSeconds(5) Then
							newSection = CurrentSectionEnum.PreExtroSecondStage
						ElseIf Me._PlayedTimeReported > Me._MediaSegmentExtro - TimeSpan.FromSeconds(10) Then
							newSection = CurrentSectionEnum.PreExtroFirstStage
						End If
					End If

				Else
					' Item mode measures from MediaLength, so a nonzero start shifts the reported
					' time. For example, with MediaLength from 2 s to 202 s, an actual 50 s
					' reports 48 s played and 152 s remaining.
					Me.PlayedTimeReported = Me._PlayedTimeActual - .MediaLength.Start
					Me.RemainingTimeReported = .MediaLength.End - Me._PlayedTimeActual
					' A zero-length MediaLength would divide by zero here, so the percent passed
					' in by the caller is used instead.
					If .MediaLength.Length > TimeSpan.Zero Then
						Me._OverallPercentPlayedReported = 100 * (Me._PlayedTimeReported.TotalSeconds / .MediaLength.Length.TotalSeconds)
					Else
						Me._OverallPercentPlayedReported = percentPlayed
					End If
					NotifyPropertyChanged(NameOf(OverallPercentPlayedReported))

					' The extro point is Extro.Start shifted by ExtroOffset, and extroLength is
					' the part of the extro left after that point. For example, an Extro from 180
					' s to 200 s with ExtroOffset -5 s gives 175 s and 25 s.
					Dim actualInExtroTs As TimeSpan = .Extro.Start + .ExtroOffset
					Dim extroLength As TimeSpan = .Extro.End - actualInExtroTs

					If Me._PlayedTimeReported < actualInExtroTs Then
						Me.RemainingTimeToExtro = ModGeneral.Max(actualInExtroTs - Me._PlayedTimeActual, TimeSpan.Zero)
					Else
						Me.RemainingTimeToExtro = TimeSpan.Zero
					End If

					' Continuing that example with MediaLength from 0 and the intro ending at 15
					' s: actual 180 s is PostExtro at 100 × 5 / 25 = 20 percent. Actual 168 s is 7
					' s before the extro, so it gets 100 × 168 / 175 = 96 percent and
					' PreExtroFirstStage. At 172 s, 3 s away, it is PreExtroSecondStage.
					If Me._PlayedTimeActual >= actualInExtroTs Then
						newSection = CurrentSectionEnum.PostExtro
						' A zero-length extro would divide by zero, so it counts as fully played.
						If extroLength = TimeSpan.Zero Then
							Me.SectionPercentPlayed = 100
						Else
							Me.SectionPercentPlayed = 100 * ((playedTs - actualInExtroTs).TotalSeconds / extroLength.TotalSeconds)
						End If
					ElseIf Me._PlayedTimeActual >= .Intro.End Then
						Me.SectionPercentPlayed = 100 * ((playedTs - .MediaLength.Start).TotalSeconds / (actualInExtroTs - .MediaLength.Start).TotalSeconds)
						If Me.RemainingTimeToExtro < TimeSpan.FromSeconds(5) Then
							newSection = CurrentSectionEnum.PreExtroSecondStage
						ElseIf Me.RemainingTimeToExtro < TimeSpan.FromSeconds(10) Then
							newSection = CurrentSectionEnum.PreExtroFirstStage
						End If
					Else
						' With no intro, the stretch before Intro.End counts as DuringIntro at 0
						' percent. Otherwise the percent runs from MediaLength.Start to Intro.End,
						' and the section is PreIntro until Intro.Start; for example, Intro 4 s to
						' 12 s with actual 3 s gives 25 percent and PreIntro.
						If .Intro.Length = TimeSpan.Zero Then
							Me.SectionPercentPlayed = 0
							newSection = CurrentSectionEnum.DuringIntro
						Else
							Me.SectionPercentPlayed = 100 * ((Me._PlayedTimeActual - .MediaLength.Start).TotalSeconds / (.Intro.End - .MediaLength.Start).TotalSeconds)
							If Me._PlayedTimeActual < .Intro.Start Then
								newSection = CurrentSectionEnum.PreIntro
							Else
								newSection = CurrentSectionEnum.DuringIntro
							End If

						End If
					End If
				End If
			End With
		Else
			' With no item, every reported value and SectionPercentPlayed go to zero and the
			' section is Empty, while the Actual values keep whatever was passed in.
			newSection = CurrentSectionEnum.Empty
			Me.PlayedTimeReported = TimeSpan.Zero
			Me.RemainingTimeReported = TimeSpan.Zero
			Me.RemainingTimeToExtro = TimeSpan.Zero
			Me._OverallPercentPlayedReported = 0
			NotifyPropertyChanged(NameOf(OverallPercentPlayedReported))
			Me.SectionPercentPlayed = 0
		End If

		' Goes through the setter, which raises CurrentSectionChangedEvent only when the section
		' really changes.
		Me.CurrentSection = newSection

		If Me._ClosingInProgress = False Then RaiseEvent PositionChangedEvent(Me)
	End Sub

	''' <summary>
	''' Returns False only when no item is loaded; an unchanged offset returns True without
	''' recomputing or raising anything. After a change it recomputes positions itself from the
	''' stored actual values and then raises ExtroOffsetChanged, so that event's handlers already
	''' see the new RemainingTimeToExtro and CurrentSection.
	''' </summary>
	Public Function SetExtroOffset(newExtroOffset As TimeSpan) As Boolean
		___BRDebug.EnterMethod2(DebugMode.MediaEng, $"newExtroOffset:{newExtroOffset.ToString}")


		If Me.MediaItem Is Nothing Then
			___BRDebug.ExitMethod2(DebugMode.MediaEng, "No media Item")
			Return False
		ElseIf Me.MediaItem.ExtroOffset = newExtroOffset Then
			___BRDebug.ExitMethod2(DebugMode.MediaEng, "No change needed")
			Return True
		End If

		' Set value on current mediaitem
		Me.MediaItem.ExtroOffset = newExtroOffset
		Me.SetPlayedPositions(Me.PlayedTimeActual, Me.RemainingTimeActual, Me.OverallPercentPlayedActual)
		RaiseEvent ExtroOffsetChanged(Me, newExtroOffset)
		___BRDebug.ExitMethod2(DebugMode.MediaEng, "Success")
		Return True
	End Function

	Public Event ExtroOffsetChanged(sender As MediaPlayerState, newExtroOffset As TimeSpan)

	Public Event CurrentSectionChangedEvent(sender As MediaPlayerState, newSection As CurrentSectionEnum)
	Private _CurrentSection As CurrentSectionEnum
	Public Property CurrentSection As CurrentSectionEnum
		Get
			Return _CurrentSection
		End Get
		Set(value As CurrentSectionEnum)
			If _CurrentSection.Equals(value) = False Then
				_CurrentSection = value
				NotifyPropertyChanged(NameOf(CurrentSection))
				RaiseEvent CurrentSectionChangedEvent(Me, value)
			End If
		End Set
	End Property

	Private _ActiveLoop As MediaLoopTiming
	Public Property ActiveLoop As MediaLoopTiming
		Get
			Return Me._ActiveLoop
		End Get
		Set(value As MediaLoopTiming)
			' Nothing over Nothing and an equal loop are ignored. Any other assignment, including
			' clearing the loop, notifies three properties and raises PositionChangedEvent, so
			' position listeners also hear of loop changes; ActiveLoopDoneCount is left untouched.
			If _ActiveLoop Is Nothing AndAlso value Is Nothing Then Exit Property
			If _ActiveLoop IsNot Nothing AndAlso _ActiveLoop.Equals(value) = True Then Exit Property
			Me._ActiveLoop = value
			NotifyPropertyChanged(NameOf(ActiveLoop))
			NotifyPropertyChanged(NameOf(HasActiveLoop))
			NotifyPropertyChanged(NameOf(ActiveLoopHasJumpToEnd))
			RaiseEvent PositionChangedEvent(Me)
		End Set
	End Property

	Public ReadOnly Property HasActiveLoop As Boolean
		Get
			Return Me._ActiveLoop IsNot Nothing
		End Get
	End Property

	Private _ActiveLoopDoneCount As Integer = -1
	Public Property ActiveLoopDoneCount As Integer
		Get
			Return _ActiveLoopDoneCount
		End Get
		Set(value As Integer)
			If _ActiveLoopDoneCount.Equals(value) = False Then
				_ActiveLoopDoneCount = value
				NotifyPropertyChanged(NameOf(ActiveLoopDoneCount))
				NotifyPropertyChanged(NameOf(ActiveLoopLoopsRemaining))
			End If
		End Set
	End Property

	''' <summary>
	''' MaxLoops minus the done count, or 0 with no loop. For example, MaxLoops 3 with a done count
	''' of 1 gives 2, and at the reset value -1 it gives 4.
	''' </summary>
	Public ReadOnly Property ActiveLoopLoopsRemaining As Integer
		Get
			If _ActiveLoop Is Nothing Then Return 0

			Return _ActiveLoop.MaxLoops - _ActiveLoopDoneCount
		End Get
	End Property

	''' <summary>
	''' Declared without an As clause, so the property is typed Object and returns a boxed Boolean.
	''' </summary>
	Public ReadOnly Property ActiveLoopHasJumpToEnd
		Get
			If _ActiveLoop Is Nothing Then Return False
			Return _ActiveLoop.JumpToEnd
		End Get
	End Property

	''' <summary>
	''' Both values equal the field defaults, so the setters' equality checks make these calls
	''' change nothing and raise no events.
	''' </summary>
	Public Sub New()
		Me.CurrentSection = CurrentSectionEnum.Empty
		Me.PlayMode = PlayModeEnum.PlayAll
	End Sub

	Public Enum SegmentTypeEnum
		None
		Other
		Hook
		Extro
	End Enum

	''' <summary>
	''' Data-contract payload for one player action. Members marked EmitDefaultValue False are left
	''' out of the serialized output while they hold their default value, whereas Action,
	''' PlayMediaSource, PlayMode and ActionSource are always written.
	''' </summary>
	<DataContract>
	Public Class PlayerEventArgs
		Inherits EventArgs

		<DataMember(EmitDefaultValue:=True)>
		Public Property Action As ActionEnum

		<DataMember(EmitDefaultValue:=False)>
		Public Property MediaItem As MediaItem

		Private _PlayMediaSource As MediaEngCoreShared.PlayMediaSourceEnum
		<DataMember(EmitDefaultValue:=True)>
		Public Property PlayMediaSource As MediaEngCoreShared.PlayMediaSourceEnum
			Get
				Return _PlayMediaSource
			End Get
			Set(value As MediaEngCoreShared.PlayMediaSourceEnum)
				If _PlayMediaSource.Equals(value) = True Then Exit Property

				_PlayMediaSource = value
			End Set
		End Property

		Private _LogReference As Double
		<DataMember(EmitDefaultValue:=False)>
		Public Property LogReference As Double
			Get
				Return Me._LogReference
			End Get
			Set(value As Double)
				If _LogReference.Equals(value) Then Exit Property
				_LogReference = value
			End Set
		End Property

		Private _ExtSchedulerReference As String
		<DataMember(EmitDefaultValue:=False)>
		Public Property ExtSchedulerReference As String
			Get
				Return Me._ExtSchedulerReference
			End Get
			Set(value As String)
				If _ExtSchedulerReference Is Nothing OrElse _ExtSchedulerReference.Equals(value) = False Then
					_ExtSchedulerReference = value
				End If
			End Set
		End Property

		<DataMember(EmitDefaultValue:=False)>
		Public Property NewValue As Double

		<DataMember(EmitDefaultValue:=False)>
		Public Property NewValue2 As Double

		Private _NewObjectValue As Object
		<DataMember(EmitDefaultValue:=False)>
		Public Property NewObjectValue As Object
			Get
				Return _NewObjectValue
			End Get
			Set(value As Object)
				_NewObjectValue = value
			End Set
		End Property

		Private _Handled As Boolean
		<DataMember(EmitDefaultValue:=False)>
		Public Property Handled As Boolean
			Get
				Return Me._Handled
			End Get
			Set(value As Boolean)
				Me._Handled = value
			End Set
		End Property

		<DataMember(EmitDefaultValue:=True)>
		Public Property PlayMode As PlayModeEnum

		' Player started command from mini-strip or preview etc.  Default is Action Strip
		<DataMember(EmitDefaultValue:=True)>
		Public Property ActionSource As ActionSourceEnum

		''' <summary>
		''' Returns Nothing for a Nothing state. PlayingListItemChange builds the
		''' PlayerListItemChangedEventArgs subclass, which handlers can test for with TypeOf; every
		''' other action gets a plain PlayerEventArgs. Both copy the state's current MediaItem and
		''' PlayMode, use System as the source, and leave the values at zero.
		''' </summary>
		Public Shared Function GetFromState(action As ActionEnum, state As MediaPlayerState) As PlayerEventArgs
			If state Is Nothing Then Return Nothing

			With state
				Select Case action
					Case ActionEnum.PlayingListItemChange
						Dim args As New PlayerListItemChangedEventArgs(action, .MediaItem, .PlayMode, ActionSourceEnum.System)
						Return args
					Case Else
						Dim args As New PlayerEventArgs(action, .MediaItem, .PlayMode, ActionSourceEnum.System)
						Return args
				End Select
			End With
		End Function

		Public Sub New()
			' for deserialization
		End Sub

		Public Sub New(action As ActionEnum, mediaItem As MediaItem, playMode As PlayModeEnum, actionSource As ActionSourceEnum)
			Me.Action = action
			Me.MediaItem = mediaItem
			Me.PlayMode = playMode
			Me.ActionSource = actionSource
		End Sub

		''' <summary>
		''' NewValue is a Double, so the Int64 argument is stored widened to Double.
		''' </summary>
		Friend Sub New(action As ActionEnum, newValue As Int64, mediaItem As MediaItem, playMode As PlayModeEnum, actionSource As ActionSourceEnum)
			Me.Action = action
			Me.MediaItem = mediaItem
			Me.NewValue = newValue
			Me.PlayMode = playMode
			Me.ActionSource = actionSource
		End Sub

		''' <summary>
		''' Reads the auto-property backing fields directly, and a missing MediaItem prints
		''' GeneralResources.NotApplicableInitialsText in place of a MediaId. Because several enum
		''' names share one value, the name printed for Action, PlayMode or ActionSource may be an
		''' alias of the one assigned.
		''' </summary>
		Public Overrides Function ToString() As String
			Return $"{Me.Action.ToString}, MediaId:{If(Me._MediaItem Is Nothing, GeneralResources.NotApplicableInitialsText, Me._MediaItem.MediaId)}, PlayMode:{Me._PlayMode.ToString}, Source:{Me._ActionSource.ToString}, Value1:{Me.NewValue}, Value2:{Me.NewValue2} "
		End Function

		''' <summary>
		''' Only three values exist: System 0, User 1 and None 2. Every other name is an alias, so a
		''' comparison cannot tell UI apart from User, for example.
		''' </summary>
		Public Enum ActionSourceEnum
			System
			User
			''' <summary>Started by the application itself.</summary>
			APP = System
			Internal = System
			UI = User
			''' <summary>No particular source.</summary>
			None = 2
			Unknown = None
			Automation = System
			ByUser = User
			Detect = System
			Local = System
			Program = System
			FromEditor = User
			FromUser = User
			NotSet = None
			Code = System
		End Enum

		''' <summary>
		''' The status actions share StatusEnum values (Closed 0, Open 16, Cued 32, Paused 48,
		''' Locked 255 and Playing 4096), so a status converts to its action by value. Closing 1 and
		''' AutoClosing 2 fall between Closed and Open, and PreviewModeChange is 8192 plus
		''' PlaySegment's 1, which is 8193.
		''' </summary>
		Public Enum ActionEnum
			Closed = MediaPlayerState.StatusEnum.Closed
			Closing = 1
			AutoClosing = 2
			Open = MediaPlayerState.StatusEnum.Open
			Cued = MediaPlayerState.StatusEnum.Cued
			Paused = MediaPlayerState.StatusEnum.Paused
			Playing = MediaPlayerState.StatusEnum.Playing
			Locked = MediaPlayerState.StatusEnum.Locked

			PreviewModeChange = 8192 + PlayModeEnum.PlaySegment
			PlayingListItemChange = 8449      ' List Player Item change
			PlayingListItemFinished = 8450
			LoopActivated = 12289
			LoopRestarted = 12293
			LoopCompleted = 12297
			LoopDiscarded = 12304
			' The Schedule program's name for an item (a carousel) starting over.
			LoopMediaItem = LoopRestarted

			CurrentSectionChanged = 16385
			MediaEndReached = 16393

			ConnectionStateConnecting = 16641       ' Internet Radio player
			ConnectionStateConnected = 16643
			ConnectionStateConnectRetryWait = 16642
			ConnectionStateDisconnected = 16640

			PositionNotification = 20481

			StreamMetadataChanged = 24577       ' Internet Radio player

			Seeking = 16386

			' Ducking not preview or cue
			DuckingChanged = 32769
			MutingChanged = 32785
			''' <summary>
			''' From here on the names repeat earlier values, except None and Create through
			''' StartPreviewLoop, which are new values 40960 to 40965.
			''' </summary>
			Close = Closed
			CueItem = Cued
			PlayItem = Playing

			' Names the player views use for the actions above, and the actions they add.
			Play = Playing
			Pause = Paused
			MediaLoaded = Cued
			PositionReport = PositionNotification
			AudioOutputMuteToggle = MutingChanged
			ChangeActiveMedia = PlayingListItemChange
			ConnectionLost = ConnectionStateDisconnected
			ConnectionRetrying = ConnectionStateConnectRetryWait
			Reconnecting = ConnectionStateConnecting
			None = 40960
			Create = 40961
			StatusReport = 40962
			DeviceDisconnected = 40963
			MediaItemPreviewLoadComplete = 40964
			StartPreviewLoop = 40965
			Disable = Locked
		End Enum

	End Class

	''' <summary>
	''' Adds list details. NewListItemIndex and ListCount are views over NewValue and NewValue2, so
	''' setting either pair changes the other.
	''' </summary>
	<DataContract>
	Public Class PlayerListItemChangedEventArgs
		Inherits PlayerEventArgs

		Public Sub New()
			' for deserialization
		End Sub

		Public Sub New(action As ActionEnum, mediaItem As MediaItem, playMode As PlayModeEnum, actionSource As ActionSourceEnum)
			MyBase.New(action, mediaItem, playMode, actionSource)
		End Sub

		Private _NewListItem As MediaListItem
		<DataMember(EmitDefaultValue:=False)>
		Public Property NewListItem As MediaListItem
			Get
				Return Me._NewListItem
			End Get
			Set(value As MediaListItem)
				Me._NewListItem = value
			End Set
		End Property

		<DataMember(EmitDefaultValue:=False)>
		Public Property NewListItemIndex As Int64
			Get
				' The index is kept as a Double and rounded when read, so index 7 is stored as 7.0
				' and read back as 7.
				Return Math.Round(Me.NewValue)
			End Get
			Set(value As Int64)
				Me.NewValue = value
			End Set
		End Property

		<DataMember(EmitDefaultValue:=False)>
		Public Property ListCount As Int64
			Get
				Return Math.Round(Me.NewValue2)
			End Get
			Set(value As Int64)
				Me.NewValue2 = value
			End Set
		End Property
	End Class

	''' <summary>
	''' The first seven values are the ones SetPlayedPositions assigns, and Extro, Fade and Unload
	''' add values 7 to 9. Every later name is an alias that repeats the Description of the member
	''' it equals.
	''' </summary>
	Public Enum CurrentSectionEnum
		Empty = 0
		<Description("Before intro")>
		PreIntro = 1
		<Description("During intro")>
		DuringIntro = 2
		<Description("Main section")>
		MainSection = 3
		<Description("Approaching extro")>
		PreExtroFirstStage = 4
		<Description("Near extro")>
		PreExtroSecondStage = 5
		<Description("After extro")>
		PostExtro = 6
		' Members the callers use, numbered on from the ones above.
		Extro = 7
		Fade = 8
		Unload = 9
		' Names callers give the members above.
		None = Empty
		<Description("Approaching extro")>
		PreExtroFirst = PreExtroFirstStage
		<Description("Near extro")>
		PreExtroSecond = PreExtroSecondStage
		<Description("During intro")>
		Intro = DuringIntro
		<Description("Approaching extro")>
		PreSegue = PreExtroFirstStage
		Segue = Extro
		' The media editor's names: before the intro, and the body between intro and extro.
		Pre = PreIntro
		[Loop] = MainSection
	End Enum

	''' <summary>
	''' Distinct values are Closed 0, Open 16, Cued 32, Paused 48, Locked 255, Playing 4096, Any
	''' 4097 and Unloading 4098. Every other name is an alias, so Finished, ErrorMediaFile or
	''' Stopped assigned to Status all trigger the Closed reset.
	''' </summary>
	Public Enum StatusEnum
		Closed = 0
		Open = 16
		Cued = 32
		Paused = 48
		Playing = 4096
		Locked = 255
		' Names the player views use for the states above.
		MediaUnknown = Closed
		MediaLoading = Open
		MediaPaused = Paused
		MediaPlaying = Playing
		MediaLockedAction = Locked
		LoadedAndPaused = Paused
		Any = 4097
		Unloading = 4098
		' Names the media editor uses: nothing loaded, loading, ready to play, playing, paused.
		None = Closed
		ValueNone = Closed
		Unknown = Closed
		Empty = Closed
		Idle = Closed
		Opening = Open
		Ready = Cued
		Play = Playing
		Pause = Paused
		Finished = Closed
		' The segue editor's names for a player with nothing playing.
		[Stop] = Closed
		Stopped = Closed
		' The log view's name for a player that is being closed.
		Closing = Unloading
		' The Schedule program's names: a player with no media, or whose file failed or was
		' closed, is closed; one playing its file is playing.
		NoMedia = Closed
		Null = Closed
		ErrorMediaFile = Closed
		ClosedMediaFile = Closed
		NotSpecified = Closed
		PlayingMediaFile = Playing
	End Enum

	''' <summary>
	''' Members without a number count on from the one before: Other is 0, SweepEnd is 3,
	''' FadeOutDontClose is 96 and Fade is 97.
	''' </summary>
	Public Enum VolumeChangeReasonEnum
		Other
		SweepStart = 2
		SweepEnd
		AutoFade = 6
		FadeIn = 9
		IntroDuckDownBegin = 51
		IntroDuckUpBegin = 56
		EndingDuckDownBegin = 91
		FadeOutClose = 95
		FadeOutDontClose
		Fade
	End Enum

	''' <summary>
	''' SetPlayedPositions only tests for PlaySegment (1), so any other value, including Null (3),
	''' takes the whole-item branch.
	''' </summary>
	Public Enum PlayModeEnum
		PlayAll = 0
		PlaySegment
		' Members the callers use, numbered on from the ones above.
		Null = 3
		PlayEntireItem = PlayAll
		[Default] = PlayAll
	End Enum

End Class
