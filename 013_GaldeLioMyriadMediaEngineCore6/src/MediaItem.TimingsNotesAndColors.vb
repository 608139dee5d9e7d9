' Keeps a media item's timing markers (media window, intro, extro, hook and loops), its notes and
' status, its audio format, its display colors, its command text and its related items, and raises
' a property change notification whenever one of them changes. Public properties hold the working
' values. Private serializer properties return Nothing for empty or unset values so that
' EmitDefaultValue:=False leaves them out, and their setters write the fields directly, which
' skips validation and notifications. CheckTimings clamps the markers in a fixed order: media
' window, then extro, then intro, hook and loops. Changes to the notes, loops and related-items
' collections are relayed as events and refresh the properties derived from them.
Imports System.Collections.ObjectModel
Imports System.Collections.Specialized
Imports System.ComponentModel
Imports System.Globalization
Imports System.Runtime.Serialization
Imports System.Windows.Media
Imports GaldeLio.Multimedia6
Imports NodaTime


Partial Public Class MediaItem
	Implements INotifyPropertyChanged '.net INotify interface

#Region "Public Properties - Note"

#End Region


#Region "Public Properties - Timings"

	''' <summary>
	''' Does nothing when _MediaLength is Nothing. The order matters: the extro is bounded by the
	''' media window before the intro is bounded by the extro's start, so the intro cannot run into
	''' the extro.
	''' </summary>
	Public Sub CheckTimings()
		If _MediaLength IsNot Nothing Then
			' The window is bounded only when the total length is known. With a zero total length,
			' the window start and end are left as stored.
			If _TotalLength > TimeSpan.Zero Then
				_MediaLength.Start = ModGeneral.ToRange(_MediaLength.Start, TimeSpan.Zero, _TotalLength)
				_MediaLength.End = ModGeneral.ToRange(_MediaLength.End, _MediaLength.Start, _TotalLength)
			End If

			' A missing extro is created with zero length at the window end. It is assigned
			' through the Extro property, so that setter's adjustments and its notification apply.
			If _Extro Is Nothing Then
				Extro = New MediaTiming(_MediaLength.End, _MediaLength.End)
			End If
			With _Extro
				.Start = ModGeneral.ToRange(.Start, _MediaLength.Start, _MediaLength.End)
				' Explicit guard so that the extro start never falls before the window start.
				If .Start < _MediaLength.Start Then
					.Start = _MediaLength.Start
				End If
				' The extro always ends at the window end, whatever end was stored.
				.End = _MediaLength.End
			End With

			If _Intro Is Nothing Then
				Intro = New MediaTiming()
			End If
			With _Intro
				.Start = ModGeneral.ToRange(.Start, _MediaLength.Start, _Extro.Start)
				.End = ModGeneral.ToRange(.End, .Start, _Extro.Start)
				' Middle is bounded from zero to the intro end, not from the intro start.
				.Middle = ModGeneral.ToRange(.Middle, TimeSpan.Zero, .End)
			End With

			If _Hook Is Nothing Then
				Hook = New MediaTiming()
			End If
			With _Hook
				' The hook is checked only against the total length, not the media window. For
				' example, with a total of 180s, a start of 200s becomes 180s and the end is
				' bounded to 0–180s. An end of 190s with a valid start is cut to 180s by the next
				' check.
				If _TotalLength > TimeSpan.Zero AndAlso .Start > _TotalLength Then
					.Start = _TotalLength
					.End = ModGeneral.ToRange(.End, TimeSpan.Zero, _TotalLength)
				End If
				If _TotalLength > TimeSpan.Zero AndAlso .End > _TotalLength Then
					.End = _TotalLength
				End If
			End With

			' Going through Loops creates an empty collection if none exists, so the loop body
			' simply does not run.
			For Each loopTiming As MediaLoopTiming In Loops
				With loopTiming
					.Start = ModGeneral.ToRange(.Start, _MediaLength.Start, _MediaLength.End)
					.End = ModGeneral.ToRange(.End, .Start, _MediaLength.End)
				End With
			Next
		End If
	End Sub

	''' <summary>
	''' Reads the length of the item's media file and compares it with the stored total length.
	''' </summary>
	''' <returns>True when the two differ by more than maxDiscrepancySeconds; False when they agree
	''' or the file's length cannot be read.</returns>
	Public Function CheckTimingDiscrepancies(maxDiscrepancySeconds As Double) As Boolean
		' Without a location, False is returned and no file is read.
		If String.IsNullOrEmpty(_MediaLocation) Then Return False
		Dim fileLength = MultimediaMethods.ReadAudioFileLength(_MediaLocation)
		' A missing result or a negative length counts as unreadable and gives False. For example,
		' a file of 182.4s against a stored 180s with a maximum of 2 gives 2.4 > 2, so True.
		If fileLength Is Nothing OrElse fileLength.Result < TimeSpan.Zero Then Return False
		Return Math.Abs((fileLength.Result - _TotalLength).TotalSeconds) > maxDiscrepancySeconds
	End Function


	''' <summary>
	''' The extro is left out of serialization when it is unset, has no settings, or starts at or
	''' after the window end, because then there is no fade. The setter bypasses the Extro setter's
	''' adjustments.
	''' </summary>
	<DataMember(Name:="Extro", EmitDefaultValue:=False, Order:=12)>
	Private Property ExtroSerializer As MediaTiming
		Get
			If _Extro Is Nothing Then Return Nothing
			If Not _Extro.HasSettings Then Return Nothing
			If _Extro.Start >= _MediaLength.End Then Return Nothing '  we dont need any extro start if its got no fade
			Return _Extro
		End Get
		Set(value As MediaTiming)
			_Extro = value
		End Set
	End Property

	Public Property Extro As MediaTiming
		Get
			Return _Extro
		End Get
		Set(value As MediaTiming)

			' An equal value returns early without a notification.
			If value.Equals(_Extro) Then
				Exit Property
			End If


			' A start past the window end collapses the extro to zero length at the end. For
			' example, with the window ending at 3:00, a start of 3:10 sets both start and end to
			' 3:00.
			If value.Start > _MediaLength.End Then
				value.Start = _MediaLength.End
				value.End = _MediaLength.End
			End If
			' A zero end or a zero Length both mean that the extro runs to the window end.
			If value.End = TimeSpan.Zero Then
				value.End = _MediaLength.End
			End If
			If value.Length = TimeSpan.Zero Then
				value.End = _MediaLength.End
			End If
			_Extro = value
			NotifyPropertyChanged("Extro")
		End Set
	End Property

	' 2/5/14 - this DM time allows the user to offset an existing, set-up extro to occur  a fixed time before the end of an audio. Intended for audio items where the length changes every time it is imported. 
	' 23/5/2014 - allow extro fade times to be negative (starting the extro fade that many seconds after THIS END OF MUISC
	' 15/8/2014 - I dont really thing user input of extro offset is necessary: rather, if extro timing is 0, and reference length and length is different, auto-calulcate a value. 
	' 1.8.0.0: extro offsets CAN be negative. If extro.end is set to 0, PLAYER uses this to auto start extro as normally as close to end as possible

	<DataMember(EmitDefaultValue:=False, Order:=13)>
	Public Property ExtroOffset As TimeSpan
		Get
			Return _ExtroOffset
		End Get
		Set(value As TimeSpan)
			If _ExtroOffset.Equals(value) Then
				Exit Property
			End If

			_ExtroOffset = value
			NotifyPropertyChanged("ExtroOffset")
		End Set
	End Property



	''' <summary>
	''' Left out when unset or without settings. Unlike the extro, there is no check against the
	''' window.
	''' </summary>
	<DataMember(Name:="Intro", EmitDefaultValue:=False, Order:=13)>
	Private Property IntroSerializer As MediaTiming
		Get
			If _Intro Is Nothing Then Return Nothing
			If Not _Intro.HasSettings Then Return Nothing
			Return (_Intro)
		End Get
		Set(value As MediaTiming)
			_Intro = value
		End Set
	End Property
	''' <summary>
	''' True only when the intro starts after the window start. A missing intro or window gives
	''' False.
	''' </summary>
	Public Function HasIntroStart() As Boolean
		If _Intro Is Nothing Then Return False
		If _MediaLength Is Nothing Then Return False
		Return _Intro.Start > _MediaLength.Start
	End Function

	Public Property Intro As MediaTiming
		Get
			Return _Intro
		End Get
		Set(value As MediaTiming)
			' Unlike Extro and Hook, no bounds are applied here. CheckTimings does that.
			If value.Equals(_Intro) Then
				Exit Property
			End If

			_Intro = value
			NotifyPropertyChanged("Intro")
		End Set
	End Property


	<DataMember(Name:="Hook", EmitDefaultValue:=False, Order:=14)>
	Private Property HookSerializer As MediaTiming
		Get
			If _Hook Is Nothing Then Return Nothing
			If Not _Hook.HasSettings Then Return Nothing
			Return _Hook
		End Get
		Set(value As MediaTiming)
			_Hook = value
		End Set
	End Property

	Public Property Hook As MediaTiming
		Get
			Return _Hook
		End Get
		Set(value As MediaTiming)
			If value.Equals(_Hook) Then
				Exit Property
			End If

			' Same collapse as the extro: a start past the window end puts both ends at the window
			' end.
			If value.Start > _MediaLength.End Then
				value.Start = _MediaLength.End
				value.End = _MediaLength.End
			End If
			_Hook = value
			NotifyPropertyChanged("Hook")
		End Set
	End Property

	<DataMember(EmitDefaultValue:=False, Order:=15)>
	Public Property ReferenceLength As TimeSpan
		Get
			Return _ReferenceLength
		End Get
		Set(value As TimeSpan)
			If _ReferenceLength.Equals(value) Then
				Exit Property
			End If

			_ReferenceLength = value
			NotifyPropertyChanged("ReferenceLength")
		End Set
	End Property

	<DataMember(EmitDefaultValue:=False, Order:=15)>
	Public Property TimeStretchOption As Integer
		Get
			Return _TimeStretchOption
		End Get
		Set(value As Integer)
			If _TimeStretchOption.Equals(value) Then
				Exit Property
			End If

			_TimeStretchOption = value
			NotifyPropertyChanged("TimeStretchOption")
		End Set
	End Property

#End Region


#Region "Public Properties - Note"


	''' <summary>
	''' Serialized under the name "Status".
	''' </summary>
	<DataMember(EmitDefaultValue:=False, Name:="Status")>
	Public Property ItemStatus As ItemStatusFlags
		Get
			Return _ItemStatus
		End Get
		Set(value As ItemStatusFlags)
			If _ItemStatus.Equals(value) Then Exit Property
			_ItemStatus = value
			NotifyPropertyChanged("ItemStatus")
		End Set
	End Property

	<DataMember(EmitDefaultValue:=False)>
	Public Property ItemStatusReference As String
		Get
			Return _ItemStatusReference
		End Get
		Set(value As String)
			' When the current value is Nothing, the assignment and notification always happen,
			' even if the new value is also Nothing.
			If (_ItemStatusReference IsNot Nothing) AndAlso
				(_ItemStatusReference.Equals(value)) Then Exit Property

			_ItemStatusReference = value
			NotifyPropertyChanged("ItemStatusReference")
		End Set
	End Property

	<DataMember(EmitDefaultValue:=False)>
	Public Property HasNotes As Boolean
		Get
			Return _HasNotes
		End Get
		Set(value As Boolean)
			If value = _HasNotes Then Exit Property
			_HasNotes = value
			NotifyPropertyChanged("HasNotes")
		End Set
	End Property

	''' <summary>
	''' The getter creates the collection on demand, so callers never get Nothing. The setter also
	''' notifies FirstAvailableNote because that property is derived from this collection.
	''' </summary>
	Public Property Notes As ObservableCollection(Of MediaNote)
		Get
			If _Notes Is Nothing Then
				_Notes = New ObservableCollection(Of MediaNote)
			End If
			Return _Notes
		End Get
		Set(value As ObservableCollection(Of MediaNote))
			If (_Notes IsNot Nothing) AndAlso (_Notes.Equals(value)) Then Exit Property
			_Notes = value
			NotifyPropertyChanged("Notes")
			NotifyPropertyChanged("FirstAvailableNote")
		End Set
	End Property

	Public ReadOnly Property FirstAvailableNote As MediaNote
		Get
			' Returns the first note in collection order whose IsValidNow is True, or Nothing.
			Return Notes.FirstOrDefault(Function(n) n.IsValidNow)
		End Get
	End Property

	''' <summary>
	''' The first note of the type given that is valid now, or Nothing.
	''' </summary>
	Public Function GetFirstAvailableNote(noteType As NoteType.NotesTypeEnum) As MediaNote
		Return Notes.FirstOrDefault(Function(n) n.NoteType = noteType AndAlso n.IsValidNow)
	End Function


	''' <summary>
	''' An empty collection is written as Nothing so that it is left out.
	''' </summary>
	<DataMember(Name:="Notes", EmitDefaultValue:=False)>
	Private Property NotesSerializer As ObservableCollection(Of MediaNote)
		Get
			If (_Notes Is Nothing) OrElse (_Notes.Count = 0) Then Return Nothing
			Return _Notes
		End Get
		Set(value As ObservableCollection(Of MediaNote))
			_Notes = value
		End Set
	End Property

	''' <summary>
	''' Applies the same rule as NotesSerializer: only a non-empty collection is written.
	''' </summary>
	Public Function ShouldSerializeNotes() As Boolean
		If _Notes Is Nothing Then Return False
		Return _Notes.Count > 0
	End Function

	''' <summary>
	''' Adding, removing or replacing notes can change which note is first valid, so
	''' FirstAvailableNote is refreshed after the event is relayed.
	''' </summary>
	Private Sub _Notes_CollectionChanged(sender As Object, e As NotifyCollectionChangedEventArgs) Handles _Notes.CollectionChanged

		RaiseEvent NotesPropertyChanged(sender, e)

		NotifyPropertyChanged("FirstAvailableNote")

	End Sub

#End Region

#Region "Public Properties - Audio Format"

	<DataMember(EmitDefaultValue:=False)>
	Public Property AudioFormat As AudioFormat
		Get
			Return _AudioFormat
		End Get
		Set(value As AudioFormat)
			If (_AudioFormat IsNot Nothing) AndAlso (_AudioFormat.Equals(value)) Then
				Exit Property
			End If
			_AudioFormat = value
			NotifyPropertyChanged("AudioFormat")
		End Set
	End Property

#End Region

	''' <summary>
	''' Created on demand like Notes. The setter also notifies HasLoops, which depends on the count.
	''' </summary>
	Public Property Loops As ObservableCollection(Of MediaLoopTiming)
		Get
			If _Loops Is Nothing Then
				_Loops = New ObservableCollection(Of MediaLoopTiming)
			End If
			Return _Loops
		End Get
		Set(value As ObservableCollection(Of MediaLoopTiming))
			If (_Loops IsNot Nothing) AndAlso (_Loops.Equals(value)) Then Exit Property
			_Loops = value
			NotifyPropertyChanged("Loops")
			NotifyPropertyChanged("HasLoops")
		End Set
	End Property

	<DataMember(Name:="Loops", EmitDefaultValue:=False, Order:=16)>
	Private Property LoopsSerializer As ObservableCollection(Of MediaLoopTiming)
		Get
			If (_Loops Is Nothing) OrElse (_Loops.Count = 0) Then Return Nothing
			Return _Loops
		End Get
		Set(value As ObservableCollection(Of MediaLoopTiming))
			_Loops = value
		End Set
	End Property

	Public Function ShouldSerializeLoops() As Boolean
		If _Loops Is Nothing Then Return False
		Return _Loops.Count > 0
	End Function


	''' <summary>
	''' Reads the field directly, so asking does not create the collection.
	''' </summary>
	Public ReadOnly Property HasLoops As Boolean
		Get
			If _Loops Is Nothing Then Return False
			Return _Loops.Count > 0
		End Get
	End Property

	''' <summary>
	''' Any change to the collection can change the count, so HasLoops is refreshed after the event
	''' is relayed.
	''' </summary>
	Private Sub _Loops_CollectionChanged(sender As Object, e As NotifyCollectionChangedEventArgs) Handles _Loops.CollectionChanged

		RaiseEvent LoopsPropertyChanged(sender, e)

		NotifyPropertyChanged("HasLoops")

	End Sub

	''' <summary>
	''' Switching this flag changes what both effective colors return, which is why they are
	''' notified too.
	''' </summary>
	Public Property UseCustomColors As Boolean
		Get
			Return _UseCustomColors
		End Get
		Set(value As Boolean)
			If _UseCustomColors.Equals(value) Then Exit Property
			_UseCustomColors = value
			NotifyPropertyChanged("UseCustomColors")
			NotifyPropertyChanged("EffectiveTextColor")
			NotifyPropertyChanged("EffectiveBackColor")
		End Set
	End Property

	''' <summary>
	''' The getter returns the default unless custom colors are on. Setting a non-default color
	''' turns custom colors on. Setting the default back does not turn them off.
	''' </summary>
	Property TextColor As Color
		Get
			If _UseCustomColors Then
				Return _TextColor
			Else
				Return DefaultTextColor
			End If
		End Get
		Set(value As Color)
			' The comparison is with the stored field, not with the getter's value, which may be
			' the default.
			If _TextColor = value Then Exit Property


			_TextColor = value

			If _TextColor <> DefaultTextColor Then UseCustomColors = True


			NotifyPropertyChanged("TextColor")
			NotifyPropertyChanged("EffectiveTextColor")
		End Set
	End Property

	''' <summary>
	''' Written as an invariant-culture string only when it differs from the default. On load the
	''' string goes through TextColor, so a non-default color turns custom colors back on. A string
	''' that ColorConverter cannot parse leaves the color unchanged.
	''' </summary>
	<DataMember(Name:="TextColor", EmitDefaultValue:=False)>
	Private Property TextColorSerializer As String
		Get
			If Not ShouldSerializeTextColor() Then Return Nothing
			Return _TextColor.ToString(CultureInfo.InvariantCulture)
		End Get
		Set(value As String)
			Try
				TextColor = CType(ColorConverter.ConvertFromString(value), Color)
			Catch ex As Exception
				'do nothing
			End Try
		End Set
	End Property
	Public Function ShouldSerializeTextColor() As Boolean
		Return _TextColor <> DefaultTextColor
	End Function

	''' <summary>
	''' Returns the same value as the TextColor getter and is the property to bind for display.
	''' </summary>
	Public ReadOnly Property EffectiveTextColor As Color
		Get
			If _UseCustomColors Then
				Return _TextColor
			Else
				Return DefaultTextColor
			End If
		End Get
	End Property
	'  backcolor 
	Property BackColor As Color
		Get
			' Mirrors TextColor: the stored color shows only when custom colors are on.
			If _UseCustomColors Then
				Return _BackColor
			Else
				Return DefaultBackColor
			End If
		End Get
		Set(value As Color)
			If _BackColor = value Then Exit Property


			_BackColor = value

			' Only a non-default back color switches custom colors on.
			If _BackColor <> DefaultBackColor Then UseCustomColors = True


			NotifyPropertyChanged("BackColor")
			NotifyPropertyChanged("EffectiveBackColor")
		End Set
	End Property


	''' <summary>
	''' Same rules as TextColorSerializer, applied to the back color.
	''' </summary>
	<DataMember(Name:="BackColor", EmitDefaultValue:=False)>
	Private Property BackColorSerializer As String
		Get
			If Not ShouldSerializeBackColor() Then Return Nothing
			Return _BackColor.ToString(CultureInfo.InvariantCulture)
		End Get
		Set(value As String)
			Try
				BackColor = CType(ColorConverter.ConvertFromString(value), Color)
			Catch ex As Exception
				'do nothing
			End Try
		End Set
	End Property
	Public Function ShouldSerializeBackColor() As Boolean
		Return _BackColor <> DefaultBackColor
	End Function

	Public ReadOnly Property EffectiveBackColor As Color
		Get
			If _UseCustomColors Then
				Return _BackColor
			Else
				Return DefaultBackColor
			End If
		End Get
	End Property


	<DataMember(EmitDefaultValue:=False)>
	Public Property CommandText As String
		Get
			Return _CommandText
		End Get
		Set(value As String)
			If (_CommandText IsNot Nothing) AndAlso (_CommandText.Equals(value)) Then
				Exit Property
			End If

			_CommandText = value
			NotifyPropertyChanged("CommandText")
		End Set
	End Property

	''' <summary>
	''' The order is: notify, recompute the timings from the related items, then notify
	''' EffectiveContentType when items were added and the first item is Nothing or among the new
	''' ones. For example, adding to an empty collection makes the new item first, so the
	''' notification fires.
	''' </summary>
	Private Sub _RelatedMediaItems_CollectionChanged(sender As Object, e As NotifyCollectionChangedEventArgs) Handles _RelatedMediaItems.CollectionChanged
		'This event is captured by items that define the collection items, but not from items that the collection format references to (eg, a sequence or loop referencing an item)
		'If references (I.e. this item hits in a sequence or loop), either of this or the reference should be in a sequence or no sequence, otherwise there's a conflict and we dont know what to do
		'If the Sub item (eg, loop... sequence is the main item and the loop the subelement, has media than the loop looks at it, but if the loop has no media but a reference media item, the SEQUENCE should update)

		NotifyPropertyChanged("RelatedMediaItems")

		'update timings
		UpdateTimingFromRelated()

		If e.NewItems IsNot Nothing AndAlso
			(_RelatedMediaItems.First Is Nothing OrElse
			 e.NewItems.Contains(_RelatedMediaItems.First)
			 ) Then
			NotifyPropertyChanged("EffectiveContentType")
		End If


	End Sub

	''' <summary>
	''' Created on demand. The setter does not recompute the timings, and the collection handler
	''' runs only for changes made afterwards.
	''' </summary>
	Public Property RelatedMediaItems As MediaItems
		Get
			If _RelatedMediaItems Is Nothing Then
				_RelatedMediaItems = New MediaItems()
			End If
			Return _RelatedMediaItems
		End Get
		Set(value As MediaItems)
			If (_RelatedMediaItems IsNot Nothing) AndAlso (_RelatedMediaItems.Equals(value)) Then Exit Property
			_RelatedMediaItems = value
			NotifyPropertyChanged("RelatedMediaItems")
		End Set
	End Property

	''' <summary>
	''' An empty collection is left out of serialization.
	''' </summary>
	<DataMember(Name:="RelatedMediaItems", EmitDefaultValue:=False, Order:=15)>
	Private Property RelatedMediaItemsSerializer As MediaItems
		Get
			If (_RelatedMediaItems Is Nothing) OrElse (_RelatedMediaItems.Count = 0) Then Return Nothing
			Return _RelatedMediaItems
		End Get
		Set(value As MediaItems)
			_RelatedMediaItems = value
		End Set
	End Property

	Public Function ShouldSerializeRelatedMediaItems() As Boolean
		If _RelatedMediaItems Is Nothing Then Return False
		Return _RelatedMediaItems.Count > 0
	End Function

	''' <summary>
	''' Builds the list recursively. For example, related items 5 and 7, where 7 has related item 9,
	''' give "(List 5,7 (List 9))". The Trim removes the trailing space left by items with no
	''' related items.
	''' </summary>
	Public Function GetRelatedMediaItemsIds() As String
		If (_RelatedMediaItems Is Nothing) OrElse (_RelatedMediaItems.Count = 0) Then Return ""
		Return "(List " & String.Join(",", _RelatedMediaItems.Select(Function(r) String.Format("{0} {1}", r.MediaId.ToString(), r.GetRelatedMediaItemsIds()).Trim()).ToArray()) & ")"
	End Function

	<DataMember(EmitDefaultValue:=False, Order:=16)>
	Public Property SelectedRelatedMediaItemIndex As Integer
		Get
			Return _SelectedRelatedMediaItemIndex
		End Get
		Set(value As Integer)
			' The timings are recomputed for the newly selected item before listeners are
			' notified.
			If _SelectedRelatedMediaItemIndex.Equals(value) Then Exit Property
			_SelectedRelatedMediaItemIndex = value
			UpdateTimingFromRelated()
			NotifyPropertyChanged("SelectedRelatedMediaItemIndex")
		End Set
	End Property

	''' <summary>
	''' Serialized under the short name "armValid".
	''' </summary>
	<DataMember(EmitDefaultValue:=False, Order:=17, Name:="armValid")>
	Public Property RequireAllRelatedMediaItemsToBeValid As Boolean
		Get
			Return _RequireAllRelatedMediaItemsToBeValid
		End Get
		Set(value As Boolean)
			If _RequireAllRelatedMediaItemsToBeValid.Equals(value) Then Exit Property
			_RequireAllRelatedMediaItemsToBeValid = value
			NotifyPropertyChanged("RequireAllRelatedMediaItemsToBeValid")
		End Set
	End Property

	''' <summary>
	''' Delegates to the three-argument overload with Nothing, Nothing and 0.
	''' </summary>
	Public Overloads Function UpdateTimingFromRelated() As Boolean
		Return UpdateTimingFromRelated(Nothing, Nothing, 0)
	End Function

	End Class
	
