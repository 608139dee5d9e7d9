Imports GaldeLio
Imports GaldeLio.Common6
Imports System.Windows
Imports System.ComponentModel
Imports System.Collections.ObjectModel

Namespace Media.MassChange
	''' <summary>
	''' Holds the choices for one mass change of audio library items: which fields to change, their
	''' new values, and the station attribute lists used to pick them. Setters raise PropertyChanged
	''' only on a real change, and they keep dependent flags consistent, for example turning a
	''' dependent option off when the option it relies on is turned off.
	''' </summary>
	Public Class MassChangeMediaParams
		Implements INotifyPropertyChanged

		''' <summary>
		''' Bindings and other listeners subscribe here. In this class the event is raised only from
		''' NotifyPropertyChanged, and the handlers run synchronously on the thread that called the
		''' setter, before that setter returns.
		''' </summary>
		Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
		''' <summary>
		''' Raises PropertyChanged for the given name. Callers pass property names as plain strings,
		''' so a renamed property needs its strings changed too.
		''' </summary>
		Public Sub NotifyPropertyChanged(propName As String)
			' VB's RaiseEvent does nothing when no handler is attached, so setters can be used
			' before any binding exists. A handler that reads other properties sees the state as
			' it stands partway through the calling setter, because some setters notify before
			' their dependent resets finish.
			RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
		End Sub

#Region "Normal Properties"

		''' <summary>
		''' True as soon as any single change is selected. Flags are checked before the collection
		''' tests. Every setter feeding this value raises a HasAnyChanges notice so that a bound
		''' command can re-query it.
		''' </summary>
		Public ReadOnly Property HasAnyChanges As Boolean
			Get
				If Me.UseBoundItems Then Return True

				If Me.UseItemTitle Then Return True
				If Me.UseAddArtist Then Return True
				If Me.UseRemoveArtist Then Return True
				If Me.UseDescription Then Return True
				If Me.UseDisplayAs Then Return True
				If Me.UseDisplayBy Then Return True
				If Me.UseItemType Then Return True
				If Me.UseSetAsSweeper Then Return True
				If Me.UseEndingType Then Return True
				If Me.UseTimeStretch Then Return True
				If Me.UseAlbumTitle Then Return True
				If Me.UseFirstReleaseYear Then Return True
				If Me.UseOutCue Then Return True
				If Me.UseStartDateTime Then Return True
				If Me.UseEndDateTime Then Return True
				If Me.UseDeleteDateTime Then Return True
				' CustomColours is the flag read here. UseCustomColours on its own is not one of
				' the tested flags.
				If Me.CustomColours Then Return True

				' Either scheduling flag alone counts as a change.
				If Me.UseAllowScheduling OrElse Me.UseApplyHourRestrictionsPreset Then Return True

				' Or evaluates all five operands, unlike OrElse. Every operand is a plain field
				' read, so the result matches a short-circuit test. Example: only UseEra True
				' gives True.
				If Me.UseCategory Or Me.UseSecondaryCategory Or Me.UseType Or Me.UseGender Or Me.UseEra Then Return True

				If Me.UseEnergy Then Return True
				If Me.UseTempo Then Return True
				If Me.UseTexture Then Return True
				If Me.UseMood Then Return True
				If Me.UseBurnout Then Return True

				' This flag needs no companion value. Turning it on counts as a change by itself.
				If Me.ClearSoftNormalisation Then Return True

				' The advert flags count here even though their setters do not raise HasAnyChanges
				' notices themselves. A bound command therefore sees them only when some other
				' notice makes it re-query.
				If Me.UseAdvertPositionInBreak Then Return True
				If Me.UseAdvertAssignTailItem Then Return True

				' A custom field only counts once it is enabled, whatever value it holds.
				If Me.CustomFields.Where(Function(item) item.IsEnabled).Any Then Return True

				' Adding counts only when at least one image is held. RemoveAll counts even with
				' no images, because it clears what the items already have.
				If Me.ImagesType = ImagesTypeEnum.Add AndAlso Me.Images.Any Then Return True
				If Me.ImagesType = ImagesTypeEnum.RemoveAll Then Return True
				If Me.HasCopyrightChanges OrElse Me.HasNotesChanges Then Return True

				Return False
			End Get
		End Property

		Public ReadOnly Property HasCopyrightChanges As Boolean
			Get
				If Me.UseCRTitle Then Return True
				If Me.UseCRPerformer Then Return True
				If Me.UseCRRecordingNumber Then Return True
				If Me.UseCRRecordLabel Then Return True
				If Me.UseCRComposer Then Return True
				If Me.UseCRPublisher Then Return True
				If Me.UseCRPRS Then Return True
				If Me.UseCRCustom1 Then Return True
				If Me.UseCRCustom2 Then Return True
				If Me.UseCRCustom3 Then Return True
				If Me.UseCRCustom4 Then Return True
				If Me.UseCRISRC Then Return True
				If Me.UseCRLicense Then Return True
				If Me.UseCRLyricist Then Return True
				If Me.UseCRPromoter Then Return True
				If Me.UseCRAddress Then Return True

				If Me.Copyright.HasMusicDurationOverride Then Return True
				If Me.Copyright.HasTotalDurationOverride Then Return True

				Return False
			End Get
		End Property

		''' <summary>
		''' Any mode other than KeepExisting counts, including PurgeAll with no new notes.
		''' </summary>
		Public ReadOnly Property HasNotesChanges As Boolean
			Get
				' Example: PurgeAll and Add both return True, and KeepExisting returns False.
				' GetProps applies the same test through the number 0.
				If Me.NoteChangeType = ChangeNoteTypeEnum.KeepExisting Then Return False
				Return True
			End Get
		End Property

		Private _NoteType As MyriadMediaEngineCore6.NoteType
		''' <summary>
		''' The selected note type, held by reference. GetProps does not record it.
		''' </summary>
		Public Property NoteType As MyriadMediaEngineCore6.NoteType
			Get
				Return Me._NoteType
			End Get
			Set(value As MyriadMediaEngineCore6.NoteType)
				' While no note type is held, any assignment raises a notice.
				If Me._NoteType Is Nothing OrElse Me._NoteType.Equals(value) = False Then
					Me._NoteType = value
					Me.NotifyPropertyChanged("NoteType")
				End If
			End Set
		End Property

		''' <summary>
		''' The members take the numbers 0, 1 and 2 in declaration order. GetProps compares against
		''' 0 to mean KeepExisting, so KeepExisting must stay the first member.
		''' </summary>
		Public Enum ChangeNoteTypeEnum
			KeepExisting
			PurgeAll
			Add
		End Enum
		''' <summary>
		''' KeepExisting is the starting state, so HasNotesChanges is False until a mode is chosen.
		''' </summary>
		Private _NoteChangeType As ChangeNoteTypeEnum = ChangeNoteTypeEnum.KeepExisting
		Public Property NoteChangeType As ChangeNoteTypeEnum
			Get
				Return Me._NoteChangeType
			End Get
			Set(value As ChangeNoteTypeEnum)
				' Enum Equals compares the underlying values. Re-assigning the current mode
				' therefore raises neither notice.
				If Me._NoteChangeType.Equals(value) = False Then
					Me._NoteChangeType = value
					Me.NotifyPropertyChanged("NoteChangeType")
					' HasNotesChanges feeds HasAnyChanges, so both notices are needed.
					Me.NotifyPropertyChanged("HasAnyChanges")
				End If
			End Set
		End Property

		''' <summary>
		''' The parameterless constructor leaves this as an empty list.
		''' </summary>
		Public Property MediaIds As List(Of Integer) = New List(Of Integer)()
		''' <summary>
		''' The MediaIds initializer has already run, so an instance built this way holds an empty
		''' list and never Nothing.
		''' </summary>
		Public Sub New()

		End Sub

		''' <summary>
		''' The initializer first creates an empty list, and this body then replaces it with the
		''' supplied ids.
		''' </summary>
		Public Sub New(mediaIds As IEnumerable(Of Integer))
			' A List argument is stored as the same instance, so later edits by the caller show up
			' here. Any other sequence is copied by ToList, for example an array {3, 5} becomes a
			' new List holding 3 and 5. A Nothing argument leaves MediaIds as Nothing, because
			' both TryCast and the ?. call yield Nothing.
			Me.MediaIds = If(TryCast(mediaIds, List(Of Integer)), mediaIds?.ToList())
		End Sub


		Private Sub _Copyright_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles _Copyright.PropertyChanged
			Select Case e.PropertyName
				Case "HasTotalDurationOverride", "HasMusicDurationOverride"
					Me.NotifyPropertyChanged("HasAnyChanges")
			End Select
		End Sub
		Private _SortAttributesAlphabetically As Boolean
		''' <summary>
		''' Read only while a Station list is first built for an item type. Changing it later
		''' neither re-sorts cached lists nor raises any Station list notice. Energy, tempo,
		''' texture, mood and burnout lists ignore it entirely.
		''' </summary>
		Public Property SortAttributesAlphabetically As Boolean
			Get
				Return Me._SortAttributesAlphabetically
			End Get
			Set(value As Boolean)
				If Me._SortAttributesAlphabetically.Equals(value) = False Then
					Me._SortAttributesAlphabetically = value
					Me.NotifyPropertyChanged("SortAttributesAlphabetically")
				End If
			End Set
		End Property

		Private _UseItemTitle As Boolean
		''' <summary>
		''' Each Use flag in this class follows the same shape: store, notify its own name, then
		''' notify HasAnyChanges when HasAnyChanges reads the flag.
		''' </summary>
		Public Property UseItemTitle As Boolean
			Get
				Return Me._UseItemTitle
			End Get
			Set(value As Boolean)
				' The equality test stops a re-assignment of the current value from raising
				' notices, which keeps two-way bindings from echoing values back and forth.
				If Me._UseItemTitle.Equals(value) = False Then
					Me._UseItemTitle = value
					Me.NotifyPropertyChanged("UseItemTitle")
					Me.NotifyPropertyChanged("HasAnyChanges")
				End If
			End Set
		End Property

		Private _ItemTitle As String
		Public Property ItemTitle As String
			Get
				Return Me._ItemTitle
			End Get
			Set(value As String)
				' While the field is Nothing, every assignment raises a notice. After that, only a
				' different value does. The other String and reference-typed setters follow this
				' pattern.
				If Me._ItemTitle Is Nothing OrElse Me._ItemTitle.Equals(value) = False Then
					Me._ItemTitle = value
					Me.NotifyPropertyChanged("ItemTitle")
				End If
			End Set
		End Property

		Private _UseAddArtist As Boolean
		Public Property UseAddArtist As Boolean
			Get
				Return Me._UseAddArtist
			End Get
			Set(value As Boolean)
				If Me._UseAddArtist.Equals(value) = False Then
					Me._UseAddArtist = value
					Me.NotifyPropertyChanged("UseAddArtist")
					Me.NotifyPropertyChanged("HasAnyChanges")
				End If
			End Set
		End Property

		Private _AddArtistName As String
		''' <summary>
		''' The artist to add. AddArtistType decides whether it is appended or replaces the existing
		''' artists.
		''' </summary>
		Public Property AddArtistName As String
			Get
				Return Me._AddArtistName
			End Get
			Set(value As String)
				If Me._AddArtistName Is Nothing OrElse Me._AddArtistName.Equals(value) = False Then
					Me._AddArtistName = value
					Me.NotifyPropertyChanged("AddArtistName")
				End If
			End Set
		End Property

		''' <summary>
		''' The explicit numbers keep the stored value stable if members are reordered. Append, 0,
		''' is also the default for a new field of this type.
		''' </summary>
		Public Enum AddArtistTypeEnum
			Append = 0
			ReplaceAll = 1
		End Enum
		Private _AddArtistType As AddArtistTypeEnum = AddArtistTypeEnum.Append
		Public Property AddArtistType As AddArtistTypeEnum
			Get
				Return Me._AddArtistType
			End Get
			Set(value As AddArtistTypeEnum)
				If Me._AddArtistType.Equals(value) = False Then
					Me._AddArtistType = value
					Me.NotifyPropertyChanged("AddArtistType")
				End If
			End Set
		End Property

		Private _UseRemoveArtist As Boolean

		Public Property UseRemoveArtist As Boolean
			Get
				Return Me._UseRemoveArtist
			End Get
			Set(value As Boolean)
				If Me._UseRemoveArtist.Equals(value) = False Then
					Me._UseRemoveArtist = value
					Me.NotifyPropertyChanged("UseRemoveArtist")
					Me.NotifyPropertyChanged("HasAnyChanges")
				End If
			End Set
		End Property

		Private _RemoveArtistName As String
		''' <summary>
		''' The artist name to remove while UseRemoveArtist is on.
		''' </summary>
		Public Property RemoveArtistName As String
			Get
				Return Me._RemoveArtistName
			End Get
			Set(value As String)
				If Me._RemoveArtistName Is Nothing OrElse Me._RemoveArtistName.Equals(value) = False Then
					Me._RemoveArtistName = value
					Me.NotifyPropertyChanged("RemoveArtistName")
				End If
			End Set
		End Property
		Private _UseDescription As Boolean
		Public Property UseDescription As Boolean
			Get
				Return Me._UseDescription
			End Get
			Set(value As Boolean)
				If Me._UseDescription.Equals(value) = False Then
					Me._UseDescription = value
					Me.NotifyPropertyChanged("UseDescription")
					Me.NotifyPropertyChanged("HasAnyChanges")
				End If
			End Set
		End Property

		Private _Description As String
		Public Property Description As String
			Get
				Return Me._Description
			End Get
			Set(value As String)
				If Me._Description Is Nothing OrElse Me._Description.Equals(value) = False Then
					Me._Description = value
					Me.NotifyPropertyChanged("Description")
				End If
			End Set
		End Property

		Private _UseDisplayAs As Boolean
		Public Property UseDisplayAs As Boolean
			Get
				Return Me._UseDisplayAs
			End Get
			Set(value As Boolean)
				If Me._UseDisplayAs.Equals(value) = False Then
					Me._UseDisplayAs = value
					Me.NotifyPropertyChanged("UseDisplayAs")
					Me.NotifyPropertyChanged("HasAnyChanges")
				End If
			End Set
		End Property

		Private _DisplayAs As String
		Public Property DisplayAs As String
			Get
				Return Me._DisplayAs
			End Get
			Set(value As String)
				If Me._DisplayAs Is Nothing OrElse Me._DisplayAs.Equals(value) = False Then
					Me._DisplayAs = value
					Me.NotifyPropertyChanged("DisplayAs")
				End If
			End Set
		End Property

		Private _UseDisplayBy As Boolean
		Public Property UseDisplayBy As Boolean
			Get
				Return Me._UseDisplayBy
			End Get
			Set(value As Boolean)
				If Me._UseDisplayBy.Equals(value) = False Then
					Me._UseDisplayBy = value
					Me.NotifyPropertyChanged("UseDisplayBy")
					Me.NotifyPropertyChanged("HasAnyChanges")
				End If
			End Set
		End Property

		Private _DisplayBy As String
		Public Property DisplayBy As String
			Get
				Return Me._DisplayBy
			End Get
			Set(value As String)
				If Me._DisplayBy Is Nothing OrElse Me._DisplayBy.Equals(value) = False Then
					Me._DisplayBy = value
					Me.NotifyPropertyChanged("DisplayBy")
				End If
			End Set
		End Property
		Private _UseItemType As Boolean
		''' <summary>
		''' Turning this flag off removes every attribute choice that depends on the item type.
		''' Turning it on resets nothing.
		''' </summary>
		Public Property UseItemType As Boolean
			Get
				Return Me._UseItemType
			End Get
			Set(value As Boolean)
				If Me._UseItemType.Equals(value) = False Then
					Me._UseItemType = value
					Me.NotifyPropertyChanged("UseItemType")
					Me.NotifyPropertyChanged("HasAnyChanges")
					' IsItemTypeSchedulable, IsItemTypeTimeStretchable and IsItemTypeCategorisable
					' all read UseItemType, so they have to be re-announced whenever it flips.
					Me.NotifyPropertyChanged("IsItemTypeSchedulable")
					Me.NotifyPropertyChanged("IsItemTypeTimeStretchable")
					Me.NotifyPropertyChanged("IsItemTypeCategorisable")

					' Category, type, gender, era, tag and scale choices only make sense alongside
					' an item type change. Turning UseItemType off therefore switches each of them
					' off and resets its value. Each flag set here raises its own HasAnyChanges
					' notice.
					If Me._UseItemType = False Then
						' Each of these setters notifies only when the value really changes, so
						' flags that were already off add no notices. Example: Category 12 becomes
						' -1 and raises one Category notice. A Category already at -1 raises none.
						Me.UseCategory = False
						Me.UseSecondaryCategory = False
						' -1 matches none of the filtered list entries, which all have numbers
						' above 0.
						Me.Category = -1
						Me.SecondaryCategory = -1

						' Era, Gender and Type are reset before their flags are cleared. Listeners
						' of the value notices can therefore still see the flags on.
						Me.Era = -1
						Me.Gender = -1
						Me.Type = -1

						Me.UseEra = False
						Me.UseGender = False
						Me.UseType = False

						' With TagsMode at None, GetProps leaves tags out. Selections are also
						' cleared so that they do not carry over if tags are turned on again.
						Me.TagsMode = TagsModeEnum.None
						' Reading StationTags can build and cache the tag list for the current
						' item type. It returns Nothing while AllStationAttributes is Nothing and
						' no list is cached, and a For Each over Nothing throws. So attributes
						' must be loaded before this branch runs.
						For Each tag In Me.StationTags
							tag.IsSelected = False
						Next

						' Energy, tempo, texture, mood and burnout are cleared in pairs. The flag
						' goes off first, then the value drops to -1.
						Me.UseEnergy = False
						Me.Energy = -1

						Me.UseTempo = False
						Me.Tempo = -1

						Me.UseTexture = False
						Me.Texture = -1

						Me.UseMood = False
						Me.Mood = -1

						Me.UseBurnout = False
						Me.Burnout = -1
					End If
				End If
			End Set
		End Property

		''' <summary>
		''' Music is the starting type. The Station lists and the derived IsItemType properties all
		''' start from it.
		''' </summary>
		Private _ItemType As MyriadCore6.MediaItemTypes = MyriadCore6.MediaItemTypes.Music
		Public Property ItemType As MyriadCore6.MediaItemTypes
			Get
				Return Me._ItemType
			End Get
			Set(value As MyriadCore6.MediaItemTypes)
				If Me._ItemType.Equals(value) = False Then
					' The field is updated before any notice, so every listener below reads the
					' new type.
					Me._ItemType = value
					Me.NotifyPropertyChanged("ItemType")
					' These notices make bound selectors re-read their lists. Each Station getter
					' then builds and caches the list for the new type, provided
					' AllStationAttributes is set, and may raise a value notice of its own while
					' doing so.
					Me.NotifyPropertyChanged("ItemTypeHasExtendedAttributes")
					Me.NotifyPropertyChanged("ItemTypeHasTagAttributes")
					Me.NotifyPropertyChanged("StationCategories")
					Me.NotifyPropertyChanged("StationTypes")
					Me.NotifyPropertyChanged("StationGenders")
					Me.NotifyPropertyChanged("StationEras")
					Me.NotifyPropertyChanged("StationTags")
					Me.NotifyPropertyChanged("StationEnergys")
					Me.NotifyPropertyChanged("StationTempos")
					Me.NotifyPropertyChanged("StationTextures")
					Me.NotifyPropertyChanged("StationMoods")
					Me.NotifyPropertyChanged("StationBurnouts")
					' The three derived flags also depend on UseItemType, so they are re-announced
					' here as well as in that setter.
					Me.NotifyPropertyChanged("IsItemTypeSchedulable")
					Me.NotifyPropertyChanged("IsItemTypeTimeStretchable")
					Me.NotifyPropertyChanged("IsItemTypeCategorisable")

					' Scheduling changes are only kept for a schedulable item type, so both flags
					' are switched off when the new type isn't one.
					If Me.IsItemTypeSchedulable = False Then
						' Clearing UseAllowScheduling already clears the preset flag inside its
						' own setter. The second assignment then finds the value unchanged and
						' raises nothing.
						Me.UseAllowScheduling = False
						Me.UseApplyHourRestrictionsPreset = False
					End If

					' The fields are cleared without raising a notice so that the Category and
					' SecondaryCategory assignments below always count as a change. Listeners are
					' then told even when the new item type's first entry has the same number as
					' the old value. If no list exists yet for the new type, both stay at -1 and
					' no notice is raised.
					Me._Category = -1
					Me._SecondaryCategory = -1
					' A list exists here only if an earlier visit to this item type built it, or
					' if a listener read StationCategories in response to the notices raised
					' above. Otherwise nothing is preselected.
					If Me._CategoriesByItemType IsNot Nothing AndAlso Me._CategoriesByItemType.ContainsKey(Me._ItemType) AndAlso Me._CategoriesByItemType(Me._ItemType).Count > 0 Then
						' Entry 0 is the placeholder that the StationCategories getter inserts.
						' Switching item type therefore resets the choice to "none held" instead
						' of keeping a number that was picked from another item type's list.
						Me.Category = Me._CategoriesByItemType(Me._ItemType)(0).AttributeNumber
						' SecondaryCategory shares the category list, so it takes the same
						' placeholder number as Category.
						Me.SecondaryCategory = Me._CategoriesByItemType(Me._ItemType)(0).AttributeNumber
					End If

					' Unlike categories, a Type list that exists but is empty still leaves Type
					' unchanged and raises the notice below.
					If Me._TypesByItemType IsNot Nothing AndAlso Me._TypesByItemType.ContainsKey(Me._ItemType) Then
						If Me._TypesByItemType(Me._ItemType).Count > 0 Then
							' Entry 0 is the placeholder with number 0. Type is therefore reset to
							' 0, not to a real type of the new item type.
							Me.Type = Me._TypesByItemType(Me._ItemType)(0).AttributeNumber
						End If
						' This is raised even when Type did not change, because the list behind it
						' now holds the new item type's entries and a bound selector has to
						' re-match the value. Era, Gender, Energy, Tempo, Texture, Mood and
						' Burnout below follow the same rule.
						Me.NotifyPropertyChanged("Type")
					End If

					' Era follows the Type pattern: preselect the placeholder, then notify even
					' without a change.
					If Me._ErasByItemType IsNot Nothing AndAlso Me._ErasByItemType.ContainsKey(Me._ItemType) Then
						If Me._ErasByItemType(Me._ItemType).Count > 0 Then
							Me.Era = Me._ErasByItemType(Me._ItemType)(0).AttributeNumber
						End If
						Me.NotifyPropertyChanged("Era")
					End If

					' Gender follows the same pattern, using the gender cache for the new item
					' type.
					If Me._GendersByItemType IsNot Nothing AndAlso Me._GendersByItemType.ContainsKey(Me._ItemType) Then
						If Me._GendersByItemType(Me._ItemType).Count > 0 Then
							Me.Gender = Me._GendersByItemType(Me._ItemType)(0).AttributeNumber
						End If
						Me.NotifyPropertyChanged("Gender")
					End If

					' Energy lists are always ordered by number, but entry 0 is still the
					' placeholder, so Energy becomes 0.
					If Me._EnergysByItemType IsNot Nothing AndAlso Me._EnergysByItemType.ContainsKey(Me._ItemType) Then
						If Me._EnergysByItemType(Me._ItemType).Count > 0 Then
							Me.Energy = Me._EnergysByItemType(Me._ItemType)(0).AttributeNumber
						End If
						Me.NotifyPropertyChanged("Energy")
					End If

					' Tempo is preselected from its own cache in the same way.
					If Me._TemposByItemType IsNot Nothing AndAlso Me._TemposByItemType.ContainsKey(Me._ItemType) Then
						If Me._TemposByItemType(Me._ItemType).Count > 0 Then
							Me.Tempo = Me._TemposByItemType(Me._ItemType)(0).AttributeNumber
						End If
						Me.NotifyPropertyChanged("Tempo")
					End If

					' Texture is preselected from its own cache in the same way.
					If Me._TexturesByItemType IsNot Nothing AndAlso Me._TexturesByItemType.ContainsKey(Me._ItemType) Then
						If Me._TexturesByItemType(Me._ItemType).Count > 0 Then
							Me.Texture = Me._TexturesByItemType(Me._ItemType)(0).AttributeNumber
						End If
						Me.NotifyPropertyChanged("Texture")
					End If

					' Mood is preselected from its own cache in the same way.
					If Me._MoodsByItemType IsNot Nothing AndAlso Me._MoodsByItemType.ContainsKey(Me._ItemType) Then
						If Me._MoodsByItemType(Me._ItemType).Count > 0 Then
							Me.Mood = Me._MoodsByItemType(Me._ItemType)(0).AttributeNumber
						End If
						Me.NotifyPropertyChanged("Mood")
					End If

					' Burnout comes last. All the value resets finish before the setter returns.
					If Me._BurnoutsByItemType IsNot Nothing AndAlso Me._BurnoutsByItemType.ContainsKey(Me._ItemType) Then
						If Me._BurnoutsByItemType(Me._ItemType).Count > 0 Then
							Me.Burnout = Me._BurnoutsByItemType(Me._ItemType)(0).AttributeNumber
						End If
						Me.NotifyPropertyChanged("Burnout")
					End If
				End If
			End Set
		End Property


		''' <summary>
		''' Delegates to MediaItem for the current ItemType. The ItemType setter raises this name,
		''' so bindings refresh when the type changes.
		''' </summary>
		Public ReadOnly Property ItemTypeHasExtendedAttributes As Boolean
			Get
				Return MyriadMediaEngineCore6.MediaItem.GetItemTypeHasExtendedAttributes(Me.ItemType)
			End Get
		End Property

		''' <summary>
		''' Delegates to MediaItem for the current ItemType. It is refreshed by the same ItemType
		''' notice.
		''' </summary>
		Public ReadOnly Property ItemTypeHasTagAttributes As Boolean
			Get
				Return MyriadMediaEngineCore6.MediaItem.GetItemTypeHasTagAttributes(Me.ItemType)
			End Get
		End Property

		Private _UseCategory As Boolean
		''' <summary>
		''' HasAnyChanges reads this flag in the combined test with the other attribute flags.
		''' </summary>
		Public Property UseCategory As Boolean
			Get
				Return Me._UseCategory
			End Get
			Set(value As Boolean)
				If Me._UseCategory.Equals(value) = False Then
					Me._UseCategory = value
					Me.NotifyPropertyChanged("UseCategory")
					Me.NotifyPropertyChanged("HasAnyChanges")
				End If
			End Set
		End Property

		Private _Category As Integer
		''' <summary>
		''' Holds an attribute number from StationCategories. 0 is the placeholder entry, -1 is the
		''' reset value, and a new instance starts at 0. GetProps records the number as text, for
		''' example "7".
		''' </summary>
		Public Property Category As Integer
			Get
				Return Me._Category
			End Get
			Set(value As Integer)
				If Me._Category.Equals(value) = False Then
					Me._Category = value
					Me.NotifyPropertyChanged("Category")
				End If
			End Set
		End Property

		Private _UseSecondaryCategory As Boolean
		''' <summary>
		''' HasAnyChanges reads this flag through the same combined test as UseCategory.
		''' </summary>
		Public Property UseSecondaryCategory As Boolean
			Get
				Return Me._UseSecondaryCategory
			End Get
			Set(value As Boolean)
				If Me._UseSecondaryCategory.Equals(value) = False Then
					Me._UseSecondaryCategory = value
					Me.NotifyPropertyChanged("UseSecondaryCategory")
				End If
			End Set
		End Property

		Private _SecondaryCategory As Integer
		''' <summary>
		''' Chosen from the same StationCategories list as Category, and reset alongside it.
		''' </summary>
		Public Property SecondaryCategory As Integer
			Get
				Return Me._SecondaryCategory
			End Get
			Set(value As Integer)
				If Me._SecondaryCategory.Equals(value) = False Then
					Me._SecondaryCategory = value
					Me.NotifyPropertyChanged("SecondaryCategory")
				End If
			End Set
		End Property

		Private _UseType As Boolean
		''' <summary>
		''' Cleared when UseItemType is turned off, together with the Type value.
		''' </summary>
		Public Property UseType As Boolean
			Get
				Return Me._UseType
			End Get
			Set(value As Boolean)
				If Me._UseType.Equals(value) = False Then
					Me._UseType = value
					Me.NotifyPropertyChanged("UseType")
					Me.NotifyPropertyChanged("HasAnyChanges")
				End If
			End Set
		End Property
		Private _Type As Integer
		''' <summary>
		''' An attribute number from StationTypes, with 0 for the placeholder and -1 after a reset.
		''' </summary>
		Public Property Type As Integer
			Get
				Return Me._Type
			End Get
			Set(value As Integer)
				If Me._Type.Equals(value) = False Then
					Me._Type = value
					Me.NotifyPropertyChanged("Type")
				End If
			End Set
		End Property

		Private _UseGender As Boolean
		''' <summary>
		''' Cleared when UseItemType is turned off, together with the Gender value.
		''' </summary>
		Public Property UseGender As Boolean
			Get
				Return Me._UseGender
			End Get
			Set(value As Boolean)
				If Me._UseGender.Equals(value) = False Then
					Me._UseGender = value
					Me.NotifyPropertyChanged("UseGender")
					Me.NotifyPropertyChanged("HasAnyChanges")
				End If
			End Set
		End Property
		Private _Gender As Integer
		''' <summary>
		''' An attribute number from StationGenders, with 0 for the placeholder and -1 after a
		''' reset.
		''' </summary>
		Public Property Gender As Integer
			Get
				Return Me._Gender
			End Get
			Set(value As Integer)
				If Me._Gender.Equals(value) = False Then
					Me._Gender = value
					Me.NotifyPropertyChanged("Gender")
				End If
			End Set
		End Property

		Private _UseEra As Boolean
		''' <summary>
		''' Cleared when UseItemType is turned off, together with the Era value.
		''' </summary>
		Public Property UseEra As Boolean
			Get
				Return Me._UseEra
			End Get
			Set(value As Boolean)
				If Me._UseEra.Equals(value) = False Then
					Me._UseEra = value
					Me.NotifyPropertyChanged("UseEra")
					Me.NotifyPropertyChanged("HasAnyChanges")
				End If
			End Set
		End Property

		Private _Era As Integer
		''' <summary>
		''' An attribute number from StationEras, with 0 for the placeholder and -1 after a reset.
		''' </summary>
		Public Property Era As Integer
			Get
				Return Me._Era
			End Get
			Set(value As Integer)
				If Me._Era.Equals(value) = False Then
					Me._Era = value
					Me.NotifyPropertyChanged("Era")
				End If
			End Set
		End Property

		''' <summary>
		''' None is the first member, so a new field of this type starts at None and GetProps leaves
		''' tags out.
		''' </summary>
		Public Enum TagsModeEnum
			None
			Add
			Remove
		End Enum
		Private _TagsMode As TagsModeEnum
		''' <summary>
		''' GetProps records this as its enum name, for example "Add". TagsMode does not feed
		''' HasAnyChanges.
		''' </summary>
		Public Property TagsMode As TagsModeEnum
			Get
				Return Me._TagsMode
			End Get
			Set(value As TagsModeEnum)
				If Me._TagsMode.Equals(value) = False Then
					Me._TagsMode = value
					Me.NotifyPropertyChanged("TagsMode")
				End If
			End Set
		End Property

		Private _UseSetAsSweeper As Boolean
		''' <summary>
		''' Switches the sweeper change on. SetAsSweeper holds the value written.
		''' </summary>
		Public Property UseSetAsSweeper As Boolean
			Get
				Return Me._UseSetAsSweeper
			End Get
			Set(value As Boolean)
				If Me._UseSetAsSweeper.Equals(value) = False Then
					Me._UseSetAsSweeper = value
					Me.NotifyPropertyChanged("UseSetAsSweeper")
					Me.NotifyPropertyChanged("HasAnyChanges")
				End If
			End Set
		End Property

		Private _SetAsSweeper As Boolean
		''' <summary>
		''' This value is recorded by GetProps, not the flag, so False is written as "False".
		''' </summary>
		Public Property SetAsSweeper As Boolean
			Get
				Return Me._SetAsSweeper
			End Get
			Set(value As Boolean)
				If Me._SetAsSweeper.Equals(value) = False Then
					Me._SetAsSweeper = value
					Me.NotifyPropertyChanged("SetAsSweeper")
				End If
			End Set
		End Property

		Private _UseEndingType As Boolean
		Public Property UseEndingType As Boolean
			Get
				Return Me._UseEndingType
			End Get
			Set(value As Boolean)
				If Me._UseEndingType.Equals(value) = False Then
					Me._UseEndingType = value
					Me.NotifyPropertyChanged("UseEndingType")
					Me.NotifyPropertyChanged("HasAnyChanges")
				End If
			End Set
		End Property

		Private _EndingType As MyriadCore6.MediaEndingEnum = MyriadCore6.MediaEndingEnum.Timesout
		''' <summary>
		''' GetProps records the number of this value rather than its name.
		''' </summary>
		Public Property EndingType As MyriadCore6.MediaEndingEnum
			Get
				Return Me._EndingType
			End Get
			Set(value As MyriadCore6.MediaEndingEnum)
				If Me._EndingType.Equals(value) = False Then
					Me._EndingType = value
					Me.NotifyPropertyChanged("EndingType")
				End If
			End Set
		End Property

		Private _NoteTypes As ObservableCollection(Of MyriadMediaEngineCore6.NoteType)
		''' <summary>
		''' A list of note types that bindings choose NoteType from. Assigning a different
		''' collection raises a notice, while edits inside it raise none from this class.
		''' </summary>
		Public Property NoteTypes As ObservableCollection(Of MyriadMediaEngineCore6.NoteType)
			Get
				Return Me._NoteTypes
			End Get
			Set(value As ObservableCollection(Of MyriadMediaEngineCore6.NoteType))
				If Me._NoteTypes Is Nothing OrElse Me._NoteTypes.Equals(value) = False Then
					Me._NoteTypes = value
					Me.NotifyPropertyChanged("NoteTypes")
				End If
			End Set
		End Property

		Private _Notes As ObservableCollection(Of MyriadMediaEngineCore6.MediaNote) = New ObservableCollection(Of MyriadMediaEngineCore6.MediaNote)
		''' <summary>
		''' Notes are edited in place through the collection. Adding or removing one raises no
		''' notice from this class.
		''' </summary>
		Public Property Notes As ObservableCollection(Of MyriadMediaEngineCore6.MediaNote)
			Get
				' The getter never returns Nothing. An empty collection is created in place even
				' after Notes is set to Nothing.
				If Me._Notes Is Nothing Then
					Me._Notes = New ObservableCollection(Of MyriadMediaEngineCore6.MediaNote)
				End If
				Return Me._Notes
			End Get
			Set(value As ObservableCollection(Of MyriadMediaEngineCore6.MediaNote))
				If Me._Notes Is Nothing OrElse Me._Notes.Equals(value) = False Then
					Me._Notes = value
					Me.NotifyPropertyChanged("Notes")
				End If
			End Set
		End Property

		''' <summary>
		''' This is false whenever UseItemType is off, whatever ItemType holds.
		''' IsItemTypeSchedulable and IsItemTypeTimeStretchable follow the same rule.
		''' </summary>
		Public ReadOnly Property IsItemTypeCategorisable As Boolean
			Get
				' AndAlso short-circuits, so with UseItemType off MediaItem is never called.
				' Example: UseItemType True and a categorisable ItemType gives True.
				Return Me.UseItemType AndAlso MyriadMediaEngineCore6.MediaItem.GetIsItemTypeCategorisable(Me.ItemType)
			End Get
		End Property

		Public ReadOnly Property IsItemTypeSchedulable As Boolean
			Get
				' Instruction counts as schedulable here even if GetIsItemTypeSchedulable says
				' otherwise.
				Return Me.UseItemType AndAlso (MyriadMediaEngineCore6.MediaItem.GetIsItemTypeSchedulable(Me.ItemType) OrElse Me.ItemType = MyriadCore6.MediaItemTypes.Instruction)
			End Get
		End Property

		Public ReadOnly Property IsItemTypeTimeStretchable As Boolean
			Get
				' Only Music and StreamedSong allow time stretch.
				Return Me.UseItemType AndAlso (Me.ItemType = MyriadCore6.MediaItemTypes.Music OrElse Me.ItemType = MyriadCore6.MediaItemTypes.StreamedSong)
			End Get
		End Property

		Private _UseAllowScheduling As Boolean
		''' <summary>
		''' Cleared automatically when the ItemType setter finds the new type not schedulable.
		''' </summary>
		Public Property UseAllowScheduling As Boolean
			Get
				Return Me._UseAllowScheduling
			End Get
			Set(value As Boolean)
				If Me._UseAllowScheduling.Equals(value) = False Then
					' The field is stored before the dependent reset, so the preset flag's notices
					' fire first and this flag's own notices follow.
					Me._UseAllowScheduling = value
					' The hour restrictions preset depends on scheduling being changed, so it is
					' dropped together with it.
					If Me._UseAllowScheduling = False Then
						Me.UseApplyHourRestrictionsPreset = False
					End If
					Me.NotifyPropertyChanged("UseAllowScheduling")
					Me.NotifyPropertyChanged("HasAnyChanges")
				End If
			End Set
		End Property

		Private _AllowScheduling As Boolean = True
		''' <summary>
		''' Starts True, so turning UseAllowScheduling on without touching this writes "True"
		''' through GetProps.
		''' </summary>
		Public Property AllowScheduling As Boolean
			Get
				Return Me._AllowScheduling
			End Get
			Set(value As Boolean)
				If Me._AllowScheduling.Equals(value) = False Then
					Me._AllowScheduling = value
					' A preset only makes sense while scheduling is allowed, so setting
					' AllowScheduling to False also drops UseApplyHourRestrictionsPreset.
					If Me._AllowScheduling = False Then
						Me.UseApplyHourRestrictionsPreset = False
					End If
					Me.NotifyPropertyChanged("AllowScheduling")
				End If
			End Set
		End Property

		Private _UseApplyHourRestrictionsPreset As Boolean
		''' <summary>
		''' Depends on both UseAllowScheduling and AllowScheduling being on. Either of them turning
		''' off clears it.
		''' </summary>
		Public Property UseApplyHourRestrictionsPreset As Boolean
			Get
				Return Me._UseApplyHourRestrictionsPreset
			End Get
			Set(value As Boolean)
				If Me._UseApplyHourRestrictionsPreset.Equals(value) = False Then
					Me._UseApplyHourRestrictionsPreset = value
					Me.NotifyPropertyChanged("UseApplyHourRestrictionsPreset")
					Me.NotifyPropertyChanged("HasAnyChanges")
				End If
			End Set
		End Property

		Private _HourRestrictionsPresets As ObservableCollection(Of PresetItem) = New ObservableCollection(Of PresetItem)
		''' <summary>
		''' Starts as an empty collection, so the Is Nothing test succeeds only after Nothing has
		''' been assigned.
		''' </summary>
		Public Property HourRestrictionsPresets As ObservableCollection(Of PresetItem)
			Get
				Return Me._HourRestrictionsPresets
			End Get
			Set(value As ObservableCollection(Of PresetItem))
				If Me._HourRestrictionsPresets Is Nothing OrElse Me._HourRestrictionsPresets.Equals(value) = False Then
					Me._HourRestrictionsPresets = value
					Me.NotifyPropertyChanged("HourRestrictionsPresets")
					' A new preset list selects its first entry. An empty or Nothing list leaves
					' no selection.
					Me.SelectedHourRestrictionPreset = Me._HourRestrictionsPresets?.FirstOrDefault
				End If
			End Set
		End Property

		Private _SelectedHourRestrictionPreset As PresetItem
		''' <summary>
		''' Set automatically to the first entry whenever HourRestrictionsPresets is replaced.
		''' </summary>
		Public Property SelectedHourRestrictionPreset As PresetItem
			Get
				Return Me._SelectedHourRestrictionPreset
			End Get
			Set(value As PresetItem)
				If Me._SelectedHourRestrictionPreset Is Nothing OrElse Me._SelectedHourRestrictionPreset.Equals(value) = False Then
					Me._SelectedHourRestrictionPreset = value
					Me.NotifyPropertyChanged("SelectedHourRestrictionPreset")
				End If
			End Set
		End Property


		''' <summary>
		''' WithEvents lets _Copyright_PropertyChanged follow whichever object is held. Each
		''' instance starts with its own new MediaCopyright.
		''' </summary>
		Private WithEvents _Copyright As MyriadMediaEngineCore6.MediaCopyright = New MyriadMediaEngineCore6.MediaCopyright
		Public Property Copyright As MyriadMediaEngineCore6.MediaCopyright
			Get
				Return Me._Copyright
			End Get
			Set(value As MyriadMediaEngineCore6.MediaCopyright)
				If Me._Copyright Is Nothing OrElse Me._Copyright.Equals(value) = False Then
					Me._Copyright = value
					Me.NotifyPropertyChanged("Copyright")
				End If
			End Set
		End Property

		Private _UseCRTitle As Boolean
		Public Property UseCRTitle As Boolean
			Get
				Return Me._UseCRTitle
			End Get
			Set(value As Boolean)
				If Me._UseCRTitle.Equals(value) = False Then
					Me._UseCRTitle = value
					Me.NotifyPropertyChanged("UseCRTitle")
					Me.NotifyPropertyChanged("HasAnyChanges")
				End If
			End Set
		End Property

		Private _UseCRPerformer As Boolean
		Public Property UseCRPerformer As Boolean
			Get
				Return Me._UseCRPerformer
			End Get
			Set(value As Boolean)
				If Me._UseCRPerformer.Equals(value) = False Then
					Me._UseCRPerformer = value
					Me.NotifyPropertyChanged("UseCRPerformer")
					Me.NotifyPropertyChanged("HasAnyChanges")
				End If
			End Set
		End Property

		Private _UseCRRecordingNumber As Boolean
		Public Property UseCRRecordingNumber As Boolean
			Get
				Return Me._UseCRRecordingNumber
			End Get
			Set(value As Boolean)
				If Me._UseCRRecordingNumber.Equals(value) = False Then
					Me._UseCRRecordingNumber = value
					Me.NotifyPropertyChanged("UseCRRecordingNumber")
					Me.NotifyPropertyChanged("HasAnyChanges")
				End If
			End Set
		End Property

		Private _UseCRRecordLabel As Boolean
		Public Property UseCRRecordLabel As Boolean
			Get
				Return Me._UseCRRecordLabel
			End Get
			Set(value As Boolean)
				If Me._UseCRRecordLabel.Equals(value) = False Then
					Me._UseCRRecordLabel = value
					Me.NotifyPropertyChanged("UseCRRecordLabel")
					Me.NotifyPropertyChanged("HasAnyChanges")
				End If
			End Set
		End Property

		Private _UseCRComposer As Boolean
		Public Property UseCRComposer As Boolean
			Get
				Return Me._UseCRComposer
			End Get
			Set(value As Boolean)
				If Me._UseCRComposer.Equals(value) = False Then
					Me._UseCRComposer = value
					Me.NotifyPropertyChanged("UseCRComposer")
					Me.NotifyPropertyChanged("HasAnyChanges")
				End If
			End Set
		End Property

		Private _UseCRPublisher As Boolean
		Public Property UseCRPublisher As Boolean
			Get
				Return Me._UseCRPublisher
			End Get
			Set(value As Boolean)
				If Me._UseCRPublisher.Equals(value) = False Then
					Me._UseCRPublisher = value
					Me.NotifyPropertyChanged("UseCRPublisher")
					Me.NotifyPropertyChanged("HasAnyChanges")
				End If
			End Set
		End Property
		Private _UseCRPRS As Boolean
		Public Property UseCRPRS As Boolean
			Get
				Return Me._UseCRPRS
			End Get
			Set(value As Boolean)
				If Me._UseCRPRS.Equals(value) = False Then
					Me._UseCRPRS = value
					Me.NotifyPropertyChanged("UseCRPRS")
					Me.NotifyPropertyChanged("HasAnyChanges")
				End If
			End Set
		End Property

		Private _UseCRCustom1 As Boolean
		Public Property UseCRCustom1 As Boolean
			Get
				Return Me._UseCRCustom1
			End Get
			Set(value As Boolean)
				If Me._UseCRCustom1.Equals(value) = False Then
					Me._UseCRCustom1 = value
					Me.NotifyPropertyChanged("UseCRCustom1")
					Me.NotifyPropertyChanged("HasAnyChanges")
				End If
			End Set
		End Property
		Private _UseCRCustom2 As Boolean
		Public Property UseCRCustom2 As Boolean
			Get
				Return Me._UseCRCustom2
			End Get
			Set(value As Boolean)
				If Me._UseCRCustom2.Equals(value) = False Then
					Me._UseCRCustom2 = value
					Me.NotifyPropertyChanged("UseCRCustom2")
					Me.NotifyPropertyChanged("HasAnyChanges")
				End If
			End Set
		End Property
		Private _UseCRCustom3 As Boolean
		Public Property UseCRCustom3 As Boolean
			Get
				Return Me._UseCRCustom3
			End Get
			Set(value As Boolean)
				If Me._UseCRCustom3.Equals(value) = False Then
					Me._UseCRCustom3 = value
					Me.NotifyPropertyChanged("UseCRCustom3")
					Me.NotifyPropertyChanged("HasAnyChanges")
				End If
			End Set
		End Property

		Private _UseCRCustom4 As Boolean
		Public Property UseCRCustom4 As Boolean
			Get
				Return Me._UseCRCustom4
			End Get
			Set(value As Boolean)
				If Me._UseCRCustom4.Equals(value) = False Then
					Me._UseCRCustom4 = value
					Me.NotifyPropertyChanged("UseCRCustom4")
					Me.NotifyPropertyChanged("HasAnyChanges")
				End If
			End Set
		End Property

		Private _UseCRISRC As Boolean
		Public Property UseCRISRC As Boolean
			Get
				Return Me._UseCRISRC
			End Get
			Set(value As Boolean)
				If Me._UseCRISRC.Equals(value) = False Then
					Me._UseCRISRC = value
					Me.NotifyPropertyChanged("UseCRISRC")
					Me.NotifyPropertyChanged("HasAnyChanges")
				End If
			End Set
		End Property

		Private _UseCRLicense As Boolean
		Public Property UseCRLicense As Boolean
			Get
				Return Me._UseCRLicense
			End Get
			Set(value As Boolean)
				If Me._UseCRLicense.Equals(value) = False Then
					Me._UseCRLicense = value
					Me.NotifyPropertyChanged("UseCRLicense")
					Me.NotifyPropertyChanged("HasAnyChanges")
				End If
			End Set
		End Property

		Private _UseCRLyricist As Boolean
		Public Property UseCRLyricist As Boolean
			Get
				Return Me._UseCRLyricist
			End Get
			Set(value As Boolean)
				If Me._UseCRLyricist.Equals(value) = False Then
					Me._UseCRLyricist = value
					Me.NotifyPropertyChanged("UseCRLyricist")
					Me.NotifyPropertyChanged("HasAnyChanges")
				End If
			End Set
		End Property

		Private _UseCRPromoter As Boolean
		Public Property UseCRPromoter As Boolean
			Get
				Return Me._UseCRPromoter
			End Get
			Set(value As Boolean)
				If Me._UseCRPromoter.Equals(value) = False Then
					Me._UseCRPromoter = value
					Me.NotifyPropertyChanged("UseCRPromoter")
					Me.NotifyPropertyChanged("HasAnyChanges")
				End If
			End Set
		End Property

		Private _useCRAddress As Boolean
		''' <summary>
		''' The backing field name starts lower case, unlike its neighbours, but the notice still
		''' uses the property name UseCRAddress.
		''' </summary>
		Public Property UseCRAddress As Boolean
			Get
				Return Me._useCRAddress
			End Get
			Set(value As Boolean)
				If Me._useCRAddress.Equals(value) = False Then
					Me._useCRAddress = value
					Me.NotifyPropertyChanged("UseCRAddress")
					Me.NotifyPropertyChanged("HasAnyChanges")
				End If
			End Set
		End Property

		Private _ClearSoftNormalisation As Boolean
		''' <summary>
		''' An action flag with no value. Its own notice is the only one raised here.
		''' </summary>
		Public Property ClearSoftNormalisation As Boolean
			Get
				Return Me._ClearSoftNormalisation
			End Get
			Set(value As Boolean)
				If Me._ClearSoftNormalisation.Equals(value) = False Then
					Me._ClearSoftNormalisation = value
					Me.NotifyPropertyChanged("ClearSoftNormalisation")
				End If
			End Set
		End Property
		Private _UseBoundItems As Boolean
		''' <summary>
		''' Checked first by HasAnyChanges. Position and bound media id are the values that go with
		''' it.
		''' </summary>
		Public Property UseBoundItems As Boolean
			Get
				Return Me._UseBoundItems
			End Get
			Set(value As Boolean)
				If Me._UseBoundItems.Equals(value) = False Then
					Me._UseBoundItems = value
					Me.NotifyPropertyChanged("UseBoundItems")
					Me.NotifyPropertyChanged("HasAnyChanges")
				End If
			End Set
		End Property

		Private _BoundItemPosition As MyriadMediaEngineCore6.MediaItem.BoundItemPositionEnum
		''' <summary>
		''' Uses MediaItem's own enum, so its numbering comes from that type.
		''' </summary>
		Public Property BoundItemPosition As MyriadMediaEngineCore6.MediaItem.BoundItemPositionEnum
			Get
				Return Me._BoundItemPosition
			End Get
			Set(value As MyriadMediaEngineCore6.MediaItem.BoundItemPositionEnum)
				If Me._BoundItemPosition.Equals(value) = False Then
					Me._BoundItemPosition = value
					Me.NotifyPropertyChanged("BoundItemPosition")
				End If
			End Set
		End Property

		Private _BoundItemMediaId As Integer
		''' <summary>
		''' Starts at 0. Any media id number is accepted here without checking.
		''' </summary>
		Public Property BoundItemMediaId As Integer
			Get
				Return Me._BoundItemMediaId
			End Get
			Set(value As Integer)
				If Me._BoundItemMediaId.Equals(value) = False Then
					Me._BoundItemMediaId = value
					Me.NotifyPropertyChanged("BoundItemMediaId")
				End If
			End Set
		End Property

		Private _UseTimeStretch As Boolean
		''' <summary>
		''' Nothing in this class stops this flag from being set for an item type that
		''' IsItemTypeTimeStretchable reports False for.
		''' </summary>
		Public Property UseTimeStretch As Boolean
			Get
				Return Me._UseTimeStretch
			End Get
			Set(value As Boolean)
				If Me._UseTimeStretch.Equals(value) = False Then
					Me._UseTimeStretch = value
					Me.NotifyPropertyChanged("UseTimeStretch")
					Me.NotifyPropertyChanged("HasAnyChanges")
				End If
			End Set
		End Property

		Private _TimeStretchAllowed As Boolean = True
		''' <summary>
		''' Starts True. GetProps records this value, not the flag.
		''' </summary>
		Public Property TimeStretchAllowed As Boolean
			Get
				Return Me._TimeStretchAllowed
			End Get
			Set(value As Boolean)
				If Me._TimeStretchAllowed.Equals(value) = False Then
					Me._TimeStretchAllowed = value
					Me.NotifyPropertyChanged("TimeStretchAllowed")
				End If
			End Set
		End Property


		Private _UseAlbumTitle As Boolean
		''' <summary>
		''' Like the other text fields, GetProps records only the flag for the album title.
		''' </summary>
		Public Property UseAlbumTitle As Boolean
			Get
				Return Me._UseAlbumTitle
			End Get
			Set(value As Boolean)
				If Me._UseAlbumTitle.Equals(value) = False Then
					Me._UseAlbumTitle = value
					Me.NotifyPropertyChanged("UseAlbumTitle")
					Me.NotifyPropertyChanged("HasAnyChanges")
				End If
			End Set
		End Property

		Private _AlbumTitle As String
		Public Property AlbumTitle As String
			Get
				Return Me._AlbumTitle
			End Get
			Set(value As String)
				If Me._AlbumTitle Is Nothing OrElse Me._AlbumTitle.Equals(value) = False Then
					Me._AlbumTitle = value
					Me.NotifyPropertyChanged("AlbumTitle")
				End If
			End Set
		End Property


		Private _UseFirstReleaseYear As Boolean
		''' <summary>
		''' GetProps reads FirstReleaseYear.Value when this flag is set, so the year must be filled
		''' first.
		''' </summary>
		Public Property UseFirstReleaseYear As Boolean
			Get
				Return Me._UseFirstReleaseYear
			End Get
			Set(value As Boolean)
				If Me._UseFirstReleaseYear.Equals(value) = False Then
					Me._UseFirstReleaseYear = value
					Me.NotifyPropertyChanged("UseFirstReleaseYear")
					Me.NotifyPropertyChanged("HasAnyChanges")
				End If
			End Set
		End Property

		Private _FirstReleaseYear As Nullable(Of Short)
		''' <summary>
		''' Example: a held 1985 is recorded by GetProps as "1985".
		''' </summary>
		Public Property FirstReleaseYear As Nullable(Of Short)
			Get
				Return Me._FirstReleaseYear
			End Get
			Set(value As Nullable(Of Short))
				' Nullable(Of Short).Equals treats two empty values as equal, so setting Nothing
				' over Nothing raises no notice.
				If Me._FirstReleaseYear.Equals(value) = False Then
					Me._FirstReleaseYear = value
					Me.NotifyPropertyChanged("FirstReleaseYear")
				End If
			End Set
		End Property

		Private _UseOutCue As Boolean
		''' <summary>
		''' The out cue text itself goes unrecorded by GetProps, only the flag.
		''' </summary>
		Public Property UseOutCue As Boolean
			Get
				Return Me._UseOutCue
			End Get
			Set(value As Boolean)
				If Me._UseOutCue.Equals(value) = False Then
					Me._UseOutCue = value
					Me.NotifyPropertyChanged("UseOutCue")
					Me.NotifyPropertyChanged("HasAnyChanges")
				End If
			End Set
		End Property

		Private _OutCue As String
		Public Property OutCue As String
			Get
				Return Me._OutCue
			End Get
			Set(value As String)
				If Me._OutCue Is Nothing OrElse Me._OutCue.Equals(value) = False Then
					Me._OutCue = value
					Me.NotifyPropertyChanged("OutCue")
				End If
			End Set
		End Property

		Private _UseStartDateTime As Boolean
		''' <summary>
		''' Recorded by GetProps as startDate with value "True".
		''' </summary>
		Public Property UseStartDateTime As Boolean
			Get
				Return Me._UseStartDateTime
			End Get
			Set(value As Boolean)
				If Me._UseStartDateTime.Equals(value) = False Then
					Me._UseStartDateTime = value
					Me.NotifyPropertyChanged("UseStartDateTime")
					Me.NotifyPropertyChanged("HasAnyChanges")
				End If
			End Set
		End Property

		Private _StartDateTime As Nullable(Of Date)
		Public Property StartDateTime As Nullable(Of Date)
			Get
				Return Me._StartDateTime
			End Get
			Set(value As Nullable(Of Date))
				' While no value is held, every assignment raises a notice, even Nothing over
				' Nothing. The other Nullable(Of Date) setters behave the same way.
				If Me._StartDateTime.HasValue = False OrElse Me._StartDateTime.Equals(value) = False Then
					Me._StartDateTime = value
					Me.NotifyPropertyChanged("StartDateTime")
				End If
			End Set
		End Property

		Private _UseEndDateTime As Boolean
		''' <summary>
		''' Recorded by GetProps as endDate with value "True".
		''' </summary>
		Public Property UseEndDateTime As Boolean
			Get
				Return Me._UseEndDateTime
			End Get
			Set(value As Boolean)
				If Me._UseEndDateTime.Equals(value) = False Then
					Me._UseEndDateTime = value
					Me.NotifyPropertyChanged("UseEndDateTime")
					Me.NotifyPropertyChanged("HasAnyChanges")
				End If
			End Set
		End Property

		Private _EndDateTime As Nullable(Of Date)
		Public Property EndDateTime As Nullable(Of Date)
			Get
				Return Me._EndDateTime
			End Get
			Set(value As Nullable(Of Date))
				If Me._EndDateTime.HasValue = False OrElse Me._EndDateTime.Equals(value) = False Then
					Me._EndDateTime = value
					Me.NotifyPropertyChanged("EndDateTime")
				End If
			End Set
		End Property

		Private _UseAdvertStartDateTime As Boolean
		''' <summary>
		''' This advert date flag raises only its own notice. HasAnyChanges and GetProps do not read
		''' it.
		''' </summary>
		Public Property UseAdvertStartDateTime As Boolean
			Get
				Return Me._UseAdvertStartDateTime
			End Get
			Set(value As Boolean)
				If Me._UseAdvertStartDateTime.Equals(value) = False Then
					Me._UseAdvertStartDateTime = value
					Me.NotifyPropertyChanged("UseAdvertStartDateTime")
				End If
			End Set
		End Property

		Private _AdvertStartDateTime As Nullable(Of Date)
		Public Property AdvertStartDateTime As Nullable(Of Date)
			Get
				Return Me._AdvertStartDateTime
			End Get
			Set(value As Nullable(Of Date))
				If Me._AdvertStartDateTime.HasValue = False OrElse Me._AdvertStartDateTime.Equals(value) = False Then
					Me._AdvertStartDateTime = value
					Me.NotifyPropertyChanged("AdvertStartDateTime")
				End If
			End Set
		End Property
		Private _UseAdvertEndDateTime As Boolean
		''' <summary>
		''' Handled the same way as UseAdvertStartDateTime.
		''' </summary>
		Public Property UseAdvertEndDateTime As Boolean
			Get
				Return Me._UseAdvertEndDateTime
			End Get
			Set(value As Boolean)
				If Me._UseAdvertEndDateTime.Equals(value) = False Then
					Me._UseAdvertEndDateTime = value
					Me.NotifyPropertyChanged("UseAdvertEndDateTime")
				End If
			End Set
		End Property

		Private _AdvertEndDateTime As Nullable(Of Date)
		Public Property AdvertEndDateTime As Nullable(Of Date)
			Get
				Return Me._AdvertEndDateTime
			End Get
			Set(value As Nullable(Of Date))
				If Me._AdvertEndDateTime.HasValue = False OrElse Me._AdvertEndDateTime.Equals(value) = False Then
					Me._AdvertEndDateTime = value
					Me.NotifyPropertyChanged("AdvertEndDateTime")
				End If
			End Set
		End Property

		Private _UseAdvertPositionInBreak As Boolean
		''' <summary>
		''' HasAnyChanges reads this flag, but the setter raises only its own notice.
		''' </summary>
		Public Property UseAdvertPositionInBreak As Boolean
			Get
				Return Me._UseAdvertPositionInBreak
			End Get
			Set(value As Boolean)
				If Me._UseAdvertPositionInBreak.Equals(value) = False Then
					' Storing before the reset lets UseAdvertAssignTailItem notify first. Example:
					' turning this off with a tail item set clears the tail flag, then announces
					' this one.
					Me._UseAdvertPositionInBreak = value
					' A tail item depends on a position in the break being set, so it is turned
					' off with it.
					If Me._UseAdvertPositionInBreak = False Then
						Me.UseAdvertAssignTailItem = False
					End If
					Me.NotifyPropertyChanged("UseAdvertPositionInBreak")
				End If
			End Set
		End Property

		Private _AdvertPositionInBreak As Adverts.AdvertLine.PositionInBreakEnum
		''' <summary>
		''' Uses the enum from Adverts.AdvertLine, and only FirstInBreak keeps a tail item.
		''' </summary>
		Public Property AdvertPositionInBreak As Adverts.AdvertLine.PositionInBreakEnum
			Get
				Return Me._AdvertPositionInBreak
			End Get
			Set(value As Adverts.AdvertLine.PositionInBreakEnum)
				If Me._AdvertPositionInBreak.Equals(value) = False Then
					Me._AdvertPositionInBreak = value
					' A tail item is only kept with FirstInBreak. Any other position turns
					' UseAdvertAssignTailItem off.
					If Me._AdvertPositionInBreak <> Adverts.AdvertLine.PositionInBreakEnum.FirstInBreak Then
						Me.UseAdvertAssignTailItem = False
					End If
					Me.NotifyPropertyChanged("AdvertPositionInBreak")
				End If
			End Set
		End Property

		Private _UseAdvertAssignTailItem As Boolean
		''' <summary>
		''' Turned off automatically by both the position flag and the position value, so it can
		''' only stay on with FirstInBreak chosen.
		''' </summary>
		Public Property UseAdvertAssignTailItem As Boolean
			Get
				Return Me._UseAdvertAssignTailItem
			End Get
			Set(value As Boolean)
				If Me._UseAdvertAssignTailItem.Equals(value) = False Then
					Me._UseAdvertAssignTailItem = value
					Me.NotifyPropertyChanged("UseAdvertAssignTailItem")
				End If
			End Set
		End Property

		Private _AdvertTailMediaId As Integer = 1
		''' <summary>
		''' Keep the attribute and the field initializer equal, so that code reading the attribute
		''' agrees with a freshly built instance.
		''' </summary>
		<System.ComponentModel.DefaultValue(1)>
		Public Property AdvertTailMediaId As Integer
			Get
				Return Me._AdvertTailMediaId
			End Get
			Set(value As Integer)
				If Me._AdvertTailMediaId.Equals(value) = False Then
					Me._AdvertTailMediaId = value
					Me.NotifyPropertyChanged("AdvertTailMediaId")
				End If
			End Set
		End Property

		Private _UseDeleteDateTime As Boolean
		''' <summary>
		''' Recorded by GetProps as deleteDate with value "True".
		''' </summary>
		Public Property UseDeleteDateTime As Boolean
			Get
				Return Me._UseDeleteDateTime
			End Get
			Set(value As Boolean)
				If Me._UseDeleteDateTime.Equals(value) = False Then
					Me._UseDeleteDateTime = value
					Me.NotifyPropertyChanged("UseDeleteDateTime")
					Me.NotifyPropertyChanged("HasAnyChanges")
				End If
			End Set
		End Property

		Private _DeleteDateTime As Nullable(Of Date)
		Public Property DeleteDateTime As Nullable(Of Date)
			Get
				Return Me._DeleteDateTime
			End Get
			Set(value As Nullable(Of Date))
				If Me._DeleteDateTime.HasValue = False OrElse Me._DeleteDateTime.Equals(value) = False Then
					Me._DeleteDateTime = value
					Me.NotifyPropertyChanged("DeleteDateTime")
				End If
			End Set
		End Property

		''' <summary>
		''' StationId may be empty, and it is read nowhere else in this class.
		''' </summary>
		Public Property StationId As Nullable(Of Integer)
		''' <summary>
		''' Stamped on every placeholder entry built by the Station getters, and always written
		''' first by GetProps. It starts at 0.
		''' </summary>
		Public Property AttributesStationId As Integer

		Private _AllStationAttributes As List(Of MyriadMediaEngineCore6.StationAttribute)
		''' <summary>
		''' The source list for every Station getter. It is filtered by attribute type, item type
		''' and numbers above 0.
		''' </summary>
		Public Property AllStationAttributes As List(Of MyriadMediaEngineCore6.StationAttribute)
			Get
				Return Me._AllStationAttributes
			End Get
			Set(value As List(Of MyriadMediaEngineCore6.StationAttribute))
				' List Equals compares references. Assigning the same list after editing it raises
				' no notice, while a new list with equal content does. Lists already cached for an
				' item type are not rebuilt either way.
				If Me._AllStationAttributes Is Nothing OrElse Me._AllStationAttributes.Equals(value) = False Then
					Me._AllStationAttributes = value
					Me.NotifyPropertyChanged("AllStationAttributes")
					Me.NotifyPropertyChanged("StationCategories")
					Me.NotifyPropertyChanged("StationTypes")
					Me.NotifyPropertyChanged("StationGenders")
					Me.NotifyPropertyChanged("StationEras")
					Me.NotifyPropertyChanged("StationTags")
					Me.NotifyPropertyChanged("StationEnergys")
					Me.NotifyPropertyChanged("StationTempos")
					Me.NotifyPropertyChanged("StationTextures")
					Me.NotifyPropertyChanged("StationMoods")
					Me.NotifyPropertyChanged("StationBurnouts")
				End If
			End Set
		End Property

		''' <summary>
		''' Each cache is created once and never replaced, so it is never Nothing. Entries are added
		''' per item type the first time that type's list is read.
		''' </summary>
		Private ReadOnly _CategoriesByItemType As New Dictionary(Of MyriadCore6.MediaItemTypes, ObservableCollection(Of MyriadMediaEngineCore6.StationAttribute))

		''' <summary>
		''' Returns the cached list for the current ItemType, builds and caches it when attributes
		''' are loaded, or returns Nothing when they are not.
		''' </summary>
		Public ReadOnly Property StationCategories As ObservableCollection(Of MyriadMediaEngineCore6.StationAttribute)
			Get
				Dim returnList = New ObservableCollection(Of MyriadMediaEngineCore6.StationAttribute)

				' The cache key is the item type alone. Once a list is built, it is returned
				' unchanged even after AllStationAttributes or SortAttributesAlphabetically
				' changes. The same holds for every other Station list below.
				If Me._CategoriesByItemType.ContainsKey(Me.ItemType) Then
					' The same instance is returned on each read, so bindings keep their item
					' objects and any edits made to this list persist.
					returnList = Me._CategoriesByItemType(Me.ItemType)
				Else
					' This returns without caching anything, so a later read builds the list once
					' AllStationAttributes has been set. Callers must handle Nothing.
					If Me._AllStationAttributes Is Nothing Then
						Return Nothing
					End If

					' Only real entries are kept: this attribute type, this item type, and numbers
					' above 0. The sort key is the number, or the description when
					' SortAttributesAlphabetically is set. The setting is read only when the list
					' is first built.
					returnList = New ObservableCollection(Of MyriadMediaEngineCore6.StationAttribute)(
					From i In Me._AllStationAttributes
					Where i.AttributeType = AttributeTypeInfo.AttributesTypeEnum.Category AndAlso i.ItemType = Me.ItemType AndAlso i.AttributeNumber > 0
					Order By If(Me.SortAttributesAlphabetically = False, i.AttributeNumber, i.Description))
					' The placeholder carries number 0 and the station id held at build time.
					' Categories use the database resource text, while the other lists use the
					' general None text.
					Dim defaultItem = New MyriadMediaEngineCore6.StationAttribute(Me.AttributesStationId, Me.ItemType, AttributeTypeInfo.AttributesTypeEnum.Category, 0, "<" & MyriadDatabaseCore6.My.Resources.DatabaseResources.NoneHeldText & ">")
					' The placeholder always sits at index 0. The ItemType setter takes entry 0 as
					' its default selection.
					returnList.Insert(0, defaultItem)
					' ContainsKey was checked above, so Add never meets an existing key here.
					Me._CategoriesByItemType.Add(Me.ItemType, returnList)
				End If

				Return returnList
			End Get
		End Property

		Private ReadOnly _TypesByItemType As New Dictionary(Of MyriadCore6.MediaItemTypes, ObservableCollection(Of MyriadMediaEngineCore6.StationAttribute))

		''' <summary>
		''' Same build-once rule as StationCategories, with the general None text for its
		''' placeholder.
		''' </summary>
		Public ReadOnly Property StationTypes As ObservableCollection(Of MyriadMediaEngineCore6.StationAttribute)
			Get
				Dim returnList = New ObservableCollection(Of MyriadMediaEngineCore6.StationAttribute)

				' A cached list skips the Type notice, so that notice fires once per item type.
				If Me._TypesByItemType.ContainsKey(Me.ItemType) Then
					returnList = Me._TypesByItemType(Me.ItemType)
				Else
					If Me._AllStationAttributes Is Nothing Then
						Return Nothing
					End If

					returnList = New ObservableCollection(Of MyriadMediaEngineCore6.StationAttribute)(
					From i In Me._AllStationAttributes
					Where i.AttributeType = AttributeTypeInfo.AttributesTypeEnum.Type AndAlso i.ItemType = Me.ItemType AndAlso i.AttributeNumber > 0
					Order By If(Me.SortAttributesAlphabetically = False, i.AttributeNumber, i.Description))

					Dim defaultItem = New MyriadMediaEngineCore6.StationAttribute(Me.AttributesStationId, Me.ItemType, AttributeTypeInfo.AttributesTypeEnum.Type, 0, "<" & Localisation.My.Resources.GeneralResources.NoneText & ">")
					returnList.Insert(0, defaultItem)
					' The list is cached before the notice. A listener that reads StationTypes
					' again receives the cached list instead of building another one.
					Me._TypesByItemType.Add(Me.ItemType, returnList)
					' A bound selector may already hold a Type value, so it is told to re-match
					' that value against the newly built list.
					Me.NotifyPropertyChanged("Type")
				End If

				Return returnList
			End Get
		End Property

		Private ReadOnly _GendersByItemType As New Dictionary(Of MyriadCore6.MediaItemTypes, ObservableCollection(Of MyriadMediaEngineCore6.StationAttribute))

		''' <summary>
		''' Same build-once rule, followed by a Gender notice the first time.
		''' </summary>
		Public ReadOnly Property StationGenders As ObservableCollection(Of MyriadMediaEngineCore6.StationAttribute)
			Get
				Dim returnList = New ObservableCollection(Of MyriadMediaEngineCore6.StationAttribute)

				If Me._GendersByItemType.ContainsKey(Me.ItemType) Then
					returnList = Me._GendersByItemType(Me.ItemType)
				Else
					If Me._AllStationAttributes Is Nothing Then
						Return Nothing
					End If

					returnList = New ObservableCollection(Of MyriadMediaEngineCore6.StationAttribute)(
					From i In Me._AllStationAttributes
					Where i.AttributeType = AttributeTypeInfo.AttributesTypeEnum.Gender AndAlso i.ItemType = Me.ItemType AndAlso i.AttributeNumber > 0
					Order By If(Me.SortAttributesAlphabetically = False, i.AttributeNumber, i.Description))
					Dim defaultItem = New MyriadMediaEngineCore6.StationAttribute(Me.AttributesStationId, Me.ItemType, AttributeTypeInfo.AttributesTypeEnum.Gender, 0, "<" & Localisation.My.Resources.GeneralResources.NoneText & ">")
					returnList.Insert(0, defaultItem)
					Me._GendersByItemType.Add(Me.ItemType, returnList)
					' Raised after caching, so a re-entrant read returns the stored list.
					Me.NotifyPropertyChanged("Gender")
				End If

				Return returnList
			End Get
		End Property

		Private ReadOnly _ErasByItemType As New Dictionary(Of MyriadCore6.MediaItemTypes, ObservableCollection(Of MyriadMediaEngineCore6.StationAttribute))

		''' <summary>
		''' Same build-once rule, followed by an Era notice the first time.
		''' </summary>
		Public ReadOnly Property StationEras As ObservableCollection(Of MyriadMediaEngineCore6.StationAttribute)
			Get
				Dim returnList = New ObservableCollection(Of MyriadMediaEngineCore6.StationAttribute)

				If Me._ErasByItemType.ContainsKey(Me.ItemType) Then
					returnList = Me._ErasByItemType(Me.ItemType)
				Else
					If Me._AllStationAttributes Is Nothing Then
						Return Nothing
					End If

					returnList = New ObservableCollection(Of MyriadMediaEngineCore6.StationAttribute)(
					From i In Me._AllStationAttributes
					Where i.AttributeType = AttributeTypeInfo.AttributesTypeEnum.Era AndAlso i.ItemType = Me.ItemType AndAlso i.AttributeNumber > 0
					Order By If(Me.SortAttributesAlphabetically = False, i.AttributeNumber, i.Description))
					Dim defaultItem = New MyriadMediaEngineCore6.StationAttribute(Me.AttributesStationId, Me.ItemType, AttributeTypeInfo.AttributesTypeEnum.Era, 0, "<" & Localisation.My.Resources.GeneralResources.NoneText & ">")
					returnList.Insert(0, defaultItem)
					Me._ErasByItemType.Add(Me.ItemType, returnList)
					' Raised after caching, so a re-entrant read returns the stored list.
					Me.NotifyPropertyChanged("Era")
				End If

				Return returnList
			End Get
		End Property

		''' <summary>
		''' Holds wrapped tag entries per item type. Selection state lives in these wrappers, so it
		''' survives switching item type away and back.
		''' </summary>
		Private ReadOnly _TagsByItemType As New Dictionary(Of MyriadCore6.MediaItemTypes, ObservableCollection(Of MyriadMediaEngineCore6.SelectableStationAttribute))

		''' <summary>
		''' Kept out of System.Text.Json output. The list is derived from AllStationAttributes and
		''' rebuilt on first read.
		''' </summary>
		<Text.Json.Serialization.JsonIgnore>
		Public ReadOnly Property StationTags As ObservableCollection(Of MyriadMediaEngineCore6.SelectableStationAttribute)
			Get
				Dim returnList = New ObservableCollection(Of MyriadMediaEngineCore6.SelectableStationAttribute)

				If Me._TagsByItemType.ContainsKey(Me.ItemType) Then
					returnList = Me._TagsByItemType(Me.ItemType)
				Else
					If Me._AllStationAttributes Is Nothing Then
						Return Nothing
					End If

					' Tags have no placeholder entry. Each attribute is wrapped so that it can be
					' selected, and the wrapper gets OnSelectedTagChangedFunction as its callback.
					returnList = New ObservableCollection(Of MyriadMediaEngineCore6.SelectableStationAttribute)(
					From i In Me._AllStationAttributes
					Where i.AttributeType = AttributeTypeInfo.AttributesTypeEnum.Tag AndAlso i.ItemType = Me.ItemType AndAlso i.AttributeNumber > 0
					Order By If(Me.SortAttributesAlphabetically = False, i.AttributeNumber, i.Description)
					Select New MyriadMediaEngineCore6.SelectableStationAttribute(i, AddressOf Me.OnSelectedTagChangedFunction))

					' Caching happens before the StationTags notice, which prevents the getter
					' from re-entering the build step.
					Me._TagsByItemType.Add(Me.ItemType, returnList)
					' This is raised from inside the getter. A listener that reads StationTags
					' again gets the cached list, so the notice does not repeat.
					Me.NotifyPropertyChanged("StationTags")
				End If

				Return returnList
			End Get
		End Property

		Private _tagsToChange As List(Of Integer) = New List(Of Integer)
		''' <summary>
		''' The getter hands out the held list itself, so callers can also add or clear numbers
		''' directly.
		''' </summary>
		Public Property TagsToChange As List(Of Integer)
			Get
				Return Me._tagsToChange
			End Get
			Set(value As List(Of Integer))
				' Assigning adds the given numbers to the held list instead of replacing it.
				' Nothing is ignored, and the list itself is never Nothing.
				If value IsNot Nothing Then
					' Example: assigning {2, 4} and then {4} leaves {2, 4, 4}, because duplicates
					' are kept.
					Me._tagsToChange.AddRange(value)
				End If
			End Set
		End Property

		Public Sub OnSelectedTagChangedFunction(sender As MyriadMediaEngineCore6.SelectableStationAttribute, newValue As Boolean)
		End Sub

		''' <summary>
		''' Returns the chosen changes as name and text pairs. Booleans and numbers become their
		''' string form, for example True becomes "True" and Category 7 becomes "7".
		''' AttributesStationId is always present. Every other key appears only when its change is
		''' chosen, and each key is added at most once, so Add never meets a duplicate.
		''' </summary>
		Public Function GetProps() As Dictionary(Of String, String)
			' A new dictionary on each call. Changes made later on this instance are not reflected
			' in a dictionary already returned.
			Dim props As New Dictionary(Of String, String)

			' The Integer is converted to text implicitly. Example: station 5 is stored as "5".
			props.Add("AttributesStationId", Me.AttributesStationId)

			' For this and the other text fields, only the flag is recorded, as "True". The text
			' itself is not recorded.
			If Me.UseItemTitle Then props.Add("itemTitle", Me.UseItemTitle)
			' The add-artist flag is stored under the key firstArtist.
			If Me.UseAddArtist Then props.Add("firstArtist", Me.UseAddArtist)

			If Me.UseDescription Then props.Add("description", Me.UseDescription)
			If Me.UseDisplayAs Then props.Add("displayAs", Me.UseDisplayAs)
			If Me.UseDisplayBy Then props.Add("displayBy", Me.UseDisplayBy)

			' Stored as the enum name. EndingType below is stored as its number.
			If Me.UseItemType Then props.Add("itemType", Me.ItemType.EnumName)
			If Me.UseSetAsSweeper Then props.Add("setAsSweeper", Me.SetAsSweeper)

			' CInt yields the underlying number, which then becomes its digit string.
			If Me.UseEndingType Then props.Add("ending", CInt(Me.EndingType))

			' The stored text is the allowed value. Example: TimeStretchAllowed False gives
			' "False" even though the change is on.
			If Me.UseTimeStretch Then props.Add("timeStretchAllowed", Me.TimeStretchAllowed)
			If Me.UseAlbumTitle Then props.Add("albumTitle", Me.UseAlbumTitle)
			' FirstReleaseYear must hold a value when UseFirstReleaseYear is set, because Value on
			' an empty Nullable throws InvalidOperationException.
			If Me.UseFirstReleaseYear Then props.Add("firstReleaseYear", Me.FirstReleaseYear.Value)

			If Me.UseOutCue Then props.Add("outCue", Me.UseOutCue)
			If Me.UseStartDateTime Then props.Add("startDate", Me.UseStartDateTime)
			If Me.UseEndDateTime Then props.Add("endDate", Me.UseEndDateTime)

			If Me.UseDeleteDateTime Then props.Add("deleteDate", Me.UseDeleteDateTime)

			' Records the AllowScheduling value itself, not the flag.
			If Me.UseAllowScheduling Then props.Add("AllowScheduling", Me.AllowScheduling)
			' The attribute values are written as numbers in text, and a placeholder choice is
			' written as "0".
			If Me.UseCategory Then props.Add("Category", Me.Category)
			If Me.UseSecondaryCategory Then props.Add("SecondaryCategory", Me.SecondaryCategory)
			If Me.UseType Then props.Add("Type", Me.Type)
			If Me.UseGender Then props.Add("Gender", Me.Gender)
			If Me.UseEra Then props.Add("Era", Me.Era)

			' The extended attributes follow the same rule. Example: Energy 3 is stored as "3".
			If Me.UseEnergy Then props.Add("Energy", Me.Energy)
			If Me.UseTempo Then props.Add("Tempo", Me.Tempo)
			If Me.UseTexture Then props.Add("Texture", Me.Texture)
			If Me.UseMood Then props.Add("Mood", Me.Mood)
			If Me.UseBurnout Then props.Add("Burnout", Me.Burnout)

			' Tags are listed only while a mode is chosen and the tag list could be built. The
			' entry records how many tags are selected, not which ones.
			If Me.TagsMode <> TagsModeEnum.None AndAlso Me.StationTags IsNot Nothing Then
				props.Add("TagsMode", Me.TagsMode.ToString)
				' Example: three selected tags store "3".
				props.Add("Tags", (From t In Me.StationTags Where t.IsSelected).Count)
			End If

			If Me.UseCRTitle Then props.Add("copyrightTitle", Me.UseCRTitle)
			If Me.UseCRPerformer Then props.Add("copyrightPerformer", Me.UseCRPerformer)
			If Me.UseCRRecordingNumber Then props.Add("copyrightRecordingNumber", Me.UseCRRecordingNumber)
			If Me.UseCRRecordLabel Then props.Add("copyrightRecordLabel", Me.UseCRRecordLabel)
			If Me.UseCRComposer Then props.Add("copyrightComposer", Me.UseCRComposer)
			If Me.UseCRPublisher Then props.Add("copyrightPublisher", Me.UseCRPublisher)
			If Me.UseCRPRS Then props.Add("copyrightPRS", Me.UseCRPRS)
			If Me.UseCRCustom1 Then props.Add("copyrightCustom1", Me.UseCRCustom1)
			If Me.UseCRCustom2 Then props.Add("copyrightCustom2", Me.UseCRCustom2)
			If Me.UseCRCustom3 Then props.Add("copyrightCustom3", Me.UseCRCustom3)
			If Me.UseCRCustom4 Then props.Add("copyrightCustom4", Me.UseCRCustom4)
			If Me.UseCRISRC Then props.Add("copyrightISRC", Me.UseCRISRC)

			If Me.UseCRLicense Then props.Add("copyrightLicense", Me.UseCRLicense)
			If Me.UseCRLyricist Then props.Add("copyrightLyricist", Me.UseCRLyricist)
			If Me.UseCRPromoter Then props.Add("copyrightPromoter", Me.UseCRPromoter)
			If Me.UseCRAddress Then props.Add("copyrightAddress", Me.UseCRAddress)

			If Me.Copyright.HasMusicDurationOverride Then props.Add("copyrightMusicDurationOverride", Me.Copyright.HasMusicDurationOverride)
			If Me.Copyright.HasTotalDurationOverride Then props.Add("copyrightTotalDurationOverride", Me.Copyright.HasTotalDurationOverride)

			' 0 is KeepExisting, the first member of ChangeNoteTypeEnum.
			If Me.NoteChangeType <> 0 Then props.Add("noteChangeType", Me.NoteChangeType)

			' Keys and casing match what callers look up, so renaming a key changes what they see.
			Return props
		End Function


		Private WithEvents _CustomFields As New List(Of MassChangeCustomField)
		''' <summary>
		''' HasAnyChanges enumerates this list, so it must hold a list, not Nothing, while
		''' HasAnyChanges is read.
		''' </summary>
		Public Property CustomFields As List(Of MassChangeCustomField)
			Get
				Return Me._CustomFields
			End Get
			Set(value As List(Of MassChangeCustomField))
				If Me._CustomFields Is Nothing OrElse Me._CustomFields.Equals(value) = False Then
					Me._CustomFields = value
					Me.NotifyPropertyChanged("CustomFields")
				End If
			End Set
		End Property

		''' <summary>
		''' KeepExisting is the first member and the starting state. Add counts only with images
		''' held, while RemoveAll counts on its own.
		''' </summary>
		Public Enum ImagesTypeEnum
			KeepExisting
			Add
			RemoveAll
		End Enum

		Private _ImagesType As ImagesTypeEnum = ImagesTypeEnum.KeepExisting
		Public Property ImagesType As ImagesTypeEnum
			Get
				Return Me._ImagesType
			End Get
			Set(value As ImagesTypeEnum)
				If Me._ImagesType.Equals(value) = False Then
					' Both notices are needed because HasAnyChanges reads ImagesType directly.
					Me._ImagesType = value
					Me.NotifyPropertyChanged("ImagesType")
					Me.NotifyPropertyChanged("HasAnyChanges")
				End If
			End Set
		End Property

		Private WithEvents _Images As ObservableCollection(Of Byte()) = New ObservableCollection(Of Byte())
		''' <summary>
		''' Each entry is one image as a byte array. Edits to the collection reach HasAnyChanges
		''' through the CollectionChanged handler.
		''' </summary>
		Public Property Images As ObservableCollection(Of Byte())
			Get
				Return Me._Images
			End Get
			Set(value As ObservableCollection(Of Byte()))
				If Me._Images Is Nothing OrElse Me._Images.Equals(value) = False Then
					' The old collection is emptied before it is swapped out, so anyone else
					' holding it sees it cleared. The Clear raises CollectionChanged while the
					' handler is still attached, which re-announces HasAnyChanges.
					Me._Images?.Clear()
					' _Images is WithEvents, so the handler moves to the new collection.
					Me._Images = value
					Me.NotifyPropertyChanged("Images")
				End If
			End Set
		End Property

		''' <summary>
		''' Adding or removing images can change HasAnyChanges when ImagesType is Add.
		''' </summary>
		Private Sub _Images_CollectionChanged(sender As Object, e As Specialized.NotifyCollectionChangedEventArgs) Handles _Images.CollectionChanged
			' Raised on every add, remove or clear, whatever ImagesType holds. Listeners re-query
			' and get the same answer when the mode is not Add.
			Me.NotifyPropertyChanged("HasAnyChanges")
		End Sub


		Private _CustomColours As Boolean
		''' <summary>
		''' The master switch for colours. HasAnyChanges reads it, and turning it off also drops
		''' UseCustomColours.
		''' </summary>
		Public Property CustomColours As Boolean
			Get
				Return Me._CustomColours
			End Get
			Set(value As Boolean)
				If Me._CustomColours.Equals(value) = False Then
					Me._CustomColours = value
					' Without CustomColours the colour values are not applied, so the override
					' flag is dropped as well.
					If Me._CustomColours = False Then
						' UseCustomColours raises its own notices before CustomColours announces
						' itself.
						Me.UseCustomColours = False
					End If
					Me.NotifyPropertyChanged("CustomColours")
					Me.NotifyPropertyChanged("HasAnyChanges")
				End If
			End Set
		End Property


		Private _UseCustomColours As Boolean
		''' <summary>
		''' The colour getters read this flag. When it flips, they switch between the stored colour
		''' and the default.
		''' </summary>
		Public Property UseCustomColours As Boolean
			Get
				Return Me._UseCustomColours
			End Get
			Set(value As Boolean)
				If Me._UseCustomColours.Equals(value) = False Then
					Me._UseCustomColours = value
					Me.NotifyPropertyChanged("UseCustomColours")
					Me.NotifyPropertyChanged("HasAnyChanges")
				End If
			End Set
		End Property

		''' <summary>
		''' Starts at the default, so a new instance reports the default whether or not
		''' UseCustomColours is set.
		''' </summary>
		Private _TextColor As System.Windows.Media.Color = MyriadMediaEngineCore6.MediaItem.DefaultTextColor
		Public Property TextColor As System.Windows.Media.Color
			Get
				' The stored colour is kept while UseCustomColours is off, so turning the flag
				' back on restores it.
				If Me._UseCustomColours Then Return Me._TextColor
				Return MyriadMediaEngineCore6.MediaItem.DefaultTextColor
			End Get
			Set(value As System.Windows.Media.Color)
				' The comparison is against the stored field, not the getter. Setting the stored
				' colour while custom colours are off still counts as a change.
				If Me._TextColor <> value Then
					Me._TextColor = value
					' Picking any non-default colour turns custom colours on. Setting the colour
					' back to the default does not turn them off.
					If Me._TextColor <> MyriadMediaEngineCore6.MediaItem.DefaultTextColor Then Me.UseCustomColours = True
					Me.NotifyPropertyChanged("TextColor")
				End If
			End Set
		End Property

		Private _BackColor As System.Windows.Media.Color = MyriadMediaEngineCore6.MediaItem.DefaultBackColor
		Public Property BackColor As System.Windows.Media.Color
			Get
				' Example: with UseCustomColours off, this returns DefaultBackColor even after a
				' different colour was stored.
				If Me._UseCustomColours Then Return Me._BackColor
				Return MyriadMediaEngineCore6.MediaItem.DefaultBackColor
			End Get
			Set(value As System.Windows.Media.Color)
				If Me._BackColor <> value Then
					Me._BackColor = value
					' Picking any non-default background turns custom colours on. Setting it back
					' to the default does not turn them off.
					If Me._BackColor <> MyriadMediaEngineCore6.MediaItem.DefaultBackColor Then Me.UseCustomColours = True
					Me.NotifyPropertyChanged("BackColor")
				End If
			End Set
		End Property

		Private _UseEnergy As Boolean
		''' <summary>
		''' Cleared together with Energy when UseItemType is turned off.
		''' </summary>
		Public Property UseEnergy As Boolean
			Get
				Return Me._UseEnergy
			End Get
			Set(value As Boolean)
				If Me._UseEnergy.Equals(value) = False Then
					Me._UseEnergy = value
					Me.NotifyPropertyChanged("UseEnergy")
					Me.NotifyPropertyChanged("HasAnyChanges")
				End If
			End Set
		End Property

		Private _Energy As Integer
		''' <summary>
		''' An attribute number from StationEnergys, with 0 for the placeholder and -1 after a
		''' reset.
		''' </summary>
		Public Property Energy As Integer
			Get
				Return Me._Energy
			End Get
			Set(value As Integer)
				If Me._Energy.Equals(value) = False Then
					Me._Energy = value
					Me.NotifyPropertyChanged("Energy")
				End If
			End Set
		End Property

		Private ReadOnly _EnergysByItemType As New Dictionary(Of MyriadCore6.MediaItemTypes, ObservableCollection(Of MyriadMediaEngineCore6.StationAttribute))
		''' <summary>
		''' Same build-once cache as the other Station lists, keyed by item type.
		''' </summary>
		Public ReadOnly Property StationEnergys As ObservableCollection(Of MyriadMediaEngineCore6.StationAttribute)
			Get
				Dim returnList = New ObservableCollection(Of MyriadMediaEngineCore6.StationAttribute)

				If Me._EnergysByItemType.ContainsKey(Me.ItemType) Then
					returnList = Me._EnergysByItemType(Me.ItemType)
				Else
					If Me._AllStationAttributes Is Nothing Then
						Return Nothing
					End If

					' Unlike categories, types, genders, eras and tags, this list is always
					' ordered by number and ignores SortAttributesAlphabetically. The same applies
					' to tempos, textures, moods and burnouts.
					returnList = New ObservableCollection(Of MyriadMediaEngineCore6.StationAttribute)(
					From i In Me._AllStationAttributes
					Where i.AttributeType = AttributeTypeInfo.AttributesTypeEnum.Energy AndAlso i.ItemType = Me.ItemType AndAlso i.AttributeNumber > 0
					Order By i.AttributeNumber)
					Dim defaultItem = New MyriadMediaEngineCore6.StationAttribute(Me.AttributesStationId, Me.ItemType, AttributeTypeInfo.AttributesTypeEnum.Energy, 0, "<" & Localisation.My.Resources.GeneralResources.NoneText & ">")
					returnList.Insert(0, defaultItem)
					Me._EnergysByItemType.Add(Me.ItemType, returnList)
					' The Energy notice lets a selector re-match its value once the list exists.
					Me.NotifyPropertyChanged("Energy")
				End If

				Return returnList
			End Get
		End Property

		Private _UseTempo As Boolean
		Public Property UseTempo As Boolean
			Get
				Return Me._UseTempo
			End Get
			Set(value As Boolean)
				If Me._UseTempo.Equals(value) = False Then
					Me._UseTempo = value
					Me.NotifyPropertyChanged("UseTempo")
					Me.NotifyPropertyChanged("HasAnyChanges")
				End If
			End Set
		End Property

		Private _Tempo As Integer
		Public Property Tempo As Integer
			Get
				Return Me._Tempo
			End Get
			Set(value As Integer)
				If Me._Tempo.Equals(value) = False Then
					Me._Tempo = value
					Me.NotifyPropertyChanged("Tempo")
				End If
			End Set
		End Property

		Private ReadOnly _TemposByItemType As New Dictionary(Of MyriadCore6.MediaItemTypes, ObservableCollection(Of MyriadMediaEngineCore6.StationAttribute))
		''' <summary>
		''' Built once per item type, ordered by number, with the None placeholder first.
		''' </summary>
		Public ReadOnly Property StationTempos As ObservableCollection(Of MyriadMediaEngineCore6.StationAttribute)
			Get
				Dim returnList = New ObservableCollection(Of MyriadMediaEngineCore6.StationAttribute)

				If Me._TemposByItemType.ContainsKey(Me.ItemType) Then
					returnList = Me._TemposByItemType(Me.ItemType)
				Else
					If Me._AllStationAttributes Is Nothing Then
						Return Nothing
					End If

					returnList = New ObservableCollection(Of MyriadMediaEngineCore6.StationAttribute)(
					From i In Me._AllStationAttributes
					Where i.AttributeType = AttributeTypeInfo.AttributesTypeEnum.Tempo AndAlso i.ItemType = Me.ItemType AndAlso i.AttributeNumber > 0
					Order By i.AttributeNumber)
					Dim defaultItem = New MyriadMediaEngineCore6.StationAttribute(Me.AttributesStationId, Me.ItemType, AttributeTypeInfo.AttributesTypeEnum.Tempo, 0, "<" & Localisation.My.Resources.GeneralResources.NoneText & ">")
					returnList.Insert(0, defaultItem)
					Me._TemposByItemType.Add(Me.ItemType, returnList)
					' The Tempo notice lets a selector re-match its value once the list exists.
					Me.NotifyPropertyChanged("Tempo")
				End If

				Return returnList
			End Get
		End Property

		Private _UseTexture As Boolean
		Public Property UseTexture As Boolean
			Get
				Return Me._UseTexture
			End Get
			Set(value As Boolean)
				If Me._UseTexture.Equals(value) = False Then
					Me._UseTexture = value
					Me.NotifyPropertyChanged("UseTexture")
					Me.NotifyPropertyChanged("HasAnyChanges")
				End If
			End Set
		End Property

		Private _Texture As Integer
		Public Property Texture As Integer
			Get
				Return Me._Texture
			End Get
			Set(value As Integer)
				If Me._Texture.Equals(value) = False Then
					Me._Texture = value
					Me.NotifyPropertyChanged("Texture")
				End If
			End Set
		End Property


		Private ReadOnly _TexturesByItemType As New Dictionary(Of MyriadCore6.MediaItemTypes, ObservableCollection(Of MyriadMediaEngineCore6.StationAttribute))
		''' <summary>
		''' Built once per item type, ordered by number, with the None placeholder first.
		''' </summary>
		Public ReadOnly Property StationTextures As ObservableCollection(Of MyriadMediaEngineCore6.StationAttribute)
			Get
				Dim returnList = New ObservableCollection(Of MyriadMediaEngineCore6.StationAttribute)

				If Me._TexturesByItemType.ContainsKey(Me.ItemType) Then
					returnList = Me._TexturesByItemType(Me.ItemType)
				Else
					If Me._AllStationAttributes Is Nothing Then
						Return Nothing
					End If

					returnList = New ObservableCollection(Of MyriadMediaEngineCore6.StationAttribute)(
					From i In Me._AllStationAttributes
					Where i.AttributeType = AttributeTypeInfo.AttributesTypeEnum.Texture AndAlso i.ItemType = Me.ItemType AndAlso i.AttributeNumber > 0
					Order By i.AttributeNumber)
					Dim defaultItem = New MyriadMediaEngineCore6.StationAttribute(Me.AttributesStationId, Me.ItemType, AttributeTypeInfo.AttributesTypeEnum.Texture, 0, "<" & Localisation.My.Resources.GeneralResources.NoneText & ">")
					returnList.Insert(0, defaultItem)
					Me._TexturesByItemType.Add(Me.ItemType, returnList)
					' The Texture notice lets a selector re-match its value once the list exists.
					Me.NotifyPropertyChanged("Texture")
				End If

				Return returnList
			End Get
		End Property

		Private _UseMood As Boolean
		Public Property UseMood As Boolean
			Get
				Return Me._UseMood
			End Get
			Set(value As Boolean)
				If Me._UseMood.Equals(value) = False Then
					Me._UseMood = value
					Me.NotifyPropertyChanged("UseMood")
					Me.NotifyPropertyChanged("HasAnyChanges")
				End If
			End Set
		End Property

		Private _Mood As Integer
		Public Property Mood As Integer
			Get
				Return Me._Mood
			End Get
			Set(value As Integer)
				If Me._Mood.Equals(value) = False Then
					Me._Mood = value
					Me.NotifyPropertyChanged("Mood")
				End If
			End Set
		End Property

		Private ReadOnly _MoodsByItemType As New Dictionary(Of MyriadCore6.MediaItemTypes, ObservableCollection(Of MyriadMediaEngineCore6.StationAttribute))
		''' <summary>
		''' Built once per item type, ordered by number, with the None placeholder first.
		''' </summary>
		Public ReadOnly Property StationMoods As ObservableCollection(Of MyriadMediaEngineCore6.StationAttribute)
			Get
				Dim returnList = New ObservableCollection(Of MyriadMediaEngineCore6.StationAttribute)

				If Me._MoodsByItemType.ContainsKey(Me.ItemType) Then
					returnList = Me._MoodsByItemType(Me.ItemType)
				Else
					If Me._AllStationAttributes Is Nothing Then
						Return Nothing
					End If

					returnList = New ObservableCollection(Of MyriadMediaEngineCore6.StationAttribute)(
					From i In Me._AllStationAttributes
					Where i.AttributeType = AttributeTypeInfo.AttributesTypeEnum.Mood AndAlso i.ItemType = Me.ItemType AndAlso i.AttributeNumber > 0
					Order By i.AttributeNumber)
					Dim defaultItem = New MyriadMediaEngineCore6.StationAttribute(Me.AttributesStationId, Me.ItemType, AttributeTypeInfo.AttributesTypeEnum.Mood, 0, "<" & Localisation.My.Resources.GeneralResources.NoneText & ">")
					returnList.Insert(0, defaultItem)
					Me._MoodsByItemType.Add(Me.ItemType, returnList)
					' The Mood notice lets a selector re-match its value once the list exists.
					Me.NotifyPropertyChanged("Mood")
				End If

				Return returnList
			End Get
		End Property

		Private _UseBurnout As Boolean
		Public Property UseBurnout As Boolean
			Get
				Return Me._UseBurnout
			End Get
			Set(value As Boolean)
				If Me._UseBurnout.Equals(value) = False Then
					Me._UseBurnout = value
					Me.NotifyPropertyChanged("UseBurnout")
					Me.NotifyPropertyChanged("HasAnyChanges")
				End If
			End Set
		End Property

		Private _Burnout As Integer
		Public Property Burnout As Integer
			Get
				Return Me._Burnout
			End Get
			Set(value As Integer)
				If Me._Burnout.Equals(value) = False Then
					Me._Burnout = value
					Me.NotifyPropertyChanged("Burnout")
				End If
			End Set
		End Property

		Private ReadOnly _BurnoutsByItemType As New Dictionary(Of MyriadCore6.MediaItemTypes, ObservableCollection(Of MyriadMediaEngineCore6.StationAttribute))
		''' <summary>
		''' Built once per item type, ordered by number, with the None placeholder first.
		''' </summary>
		Public ReadOnly Property StationBurnouts As ObservableCollection(Of MyriadMediaEngineCore6.StationAttribute)
			Get
				Dim returnList = New ObservableCollection(Of MyriadMediaEngineCore6.StationAttribute)

				If Me._BurnoutsByItemType.ContainsKey(Me.ItemType) Then
					returnList = Me._BurnoutsByItemType(Me.ItemType)
				Else
					If Me._AllStationAttributes Is Nothing Then
						Return Nothing
					End If

					returnList = New ObservableCollection(Of MyriadMediaEngineCore6.StationAttribute)(
					From i In Me._AllStationAttributes
					Where i.AttributeType = AttributeTypeInfo.AttributesTypeEnum.Burnout AndAlso i.ItemType = Me.ItemType AndAlso i.AttributeNumber > 0
					Order By i.AttributeNumber)
					Dim defaultItem = New MyriadMediaEngineCore6.StationAttribute(Me.AttributesStationId, Me.ItemType, AttributeTypeInfo.AttributesTypeEnum.Burnout, 0, "<" & Localisation.My.Resources.GeneralResources.NoneText & ">")
					returnList.Insert(0, defaultItem)
					Me._BurnoutsByItemType.Add(Me.ItemType, returnList)
					' The Burnout notice lets a selector re-match its value once the list exists.
					Me.NotifyPropertyChanged("Burnout")
				End If

				Return returnList
			End Get
		End Property


		<System.Runtime.Serialization.OnDeserialized>
		Private Sub OnDeserialized(context As System.Runtime.Serialization.StreamingContext)

			If Me.Copyright Is Nothing Then
				Me.Copyright = New MyriadMediaEngineCore6.MediaCopyright
			End If

		End Sub
#End Region

	End Class

End Namespace
