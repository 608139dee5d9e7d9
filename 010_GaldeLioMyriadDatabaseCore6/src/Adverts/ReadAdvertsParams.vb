' Holds the filter settings for reading adverts, each raising PropertyChanged when its value
' changes so a bound view can follow it. Choosing a DateSearchType rewrites the date range and
' both date-use flags to a preset, while the constructor starts the range on today's local day
' stored as UTC. Each Use flag and its paired value are separate properties, and only the
' DateSearchType setter changes other properties.
Imports System.ComponentModel

Namespace Adverts

	Public Class ReadAdvertsParams
		Implements INotifyPropertyChanged

#Region "INotifyPropertyChanged implementation"

		Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

		''' <summary>
		''' Raises PropertyChanged with the given name; setters pass NameOf of themselves, so
		''' renaming a property keeps the notified name in step.
		''' </summary>
		Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
			RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
		End Sub
#End Region

#Region "Constructor"

		Public Sub New()

			' The default range is the current local day, midnight to one second before the next
			' midnight, converted to UTC; for example at UTC+2 it becomes 22:00:00 on the previous
			' day to 21:59:59. Now().Date keeps the Local kind, so ToUniversalTime shifts by the
			' local time zone.
			StartDateUtc = Now().Date.ToUniversalTime
			EndDateUtc = Now().Date.AddDays(1).AddSeconds(-1).ToUniversalTime

		End Sub

#End Region

#Region "Simulate settings - not serialised"

		Public Property DateSearchType As AdvertLogDateTimeSelectionEnum
			Get
				Return _DateSearchType
			End Get
			Set(value As AdvertLogDateTimeSelectionEnum)
				' Only a real change resets the dates; assigning the current mode again keeps any
				' edits made to the range.
				If Not _DateSearchType.Equals(value) Then
					_DateSearchType = value

					'set latest dates as appropriate
					Select Case _DateSearchType
						Case AdvertLogDateTimeSelectionEnum.Old
							' New Date gives an Unspecified kind, so it is marked Local before
							' conversion; Old ends one second before today's local midnight and so
							' never overlaps the Today preset.
							StartDateUtc = DateTime.SpecifyKind(New Date(2000, 1, 1), DateTimeKind.Local).ToUniversalTime
							EndDateUtc = Now().Date.AddSeconds(-1).ToUniversalTime
							UseStartDate = False
							UseEndDate = False
						Case AdvertLogDateTimeSelectionEnum.Today
							StartDateUtc = Now().Date.ToUniversalTime
							EndDateUtc = Now().Date.AddDays(1).AddSeconds(-1).ToUniversalTime
							UseStartDate = False
							UseEndDate = False
						Case AdvertLogDateTimeSelectionEnum.Future
							' Future starts at tomorrow's local midnight and runs to the fixed
							' late bound.
							StartDateUtc = Now().Date.AddDays(1).ToUniversalTime
							EndDateUtc = DateTime.SpecifyKind(New Date(2050, 1, 1), DateTimeKind.Local).ToUniversalTime
							UseStartDate = False
							UseEndDate = False
						' All and Inactive share the widest span, from the early bound to the late
						' bound.
						Case AdvertLogDateTimeSelectionEnum.All, AdvertLogDateTimeSelectionEnum.Inactive
							StartDateUtc = DateTime.SpecifyKind(New Date(2000, 1, 1), DateTimeKind.Local).ToUniversalTime
							EndDateUtc = DateTime.SpecifyKind(New Date(2050, 1, 1), DateTimeKind.Local).ToUniversalTime
							UseStartDate = False
							UseEndDate = False
						Case AdvertLogDateTimeSelectionEnum.Custom
							StartDateUtc = Now().Date.ToUniversalTime
							EndDateUtc = Now().Date.AddDays(1).AddSeconds(-1).ToUniversalTime
							' Custom starts from the same range as the constructor and is the only
							' mode that switches both date-use flags on.
							UseStartDate = True
							UseEndDate = True
						' Any other value leaves dates and flags as they were, but the new mode is
						' still stored and notified.
						Case Else
					End Select

					NotifyPropertyChanged(NameOf(DateSearchType))
				End If
			End Set
		End Property
		Private _DateSearchType As AdvertLogDateTimeSelectionEnum

		''' <summary>
		''' The start and end media ids are stored separately; neither setter compares them.
		''' </summary>
		Public Property StartMediaId As Integer
			Get
				Return _StartMediaId
			End Get
			Set(value As Integer)
				If Not _StartMediaId.Equals(value) Then
					_StartMediaId = value

					NotifyPropertyChanged(NameOf(StartMediaId))
				End If
			End Set
		End Property
		Private _StartMediaId As Integer

		Public Property EndMediaId As Integer
			Get
				Return _EndMediaId
			End Get
			Set(value As Integer)
				If Not _EndMediaId.Equals(value) Then
					_EndMediaId = value

					NotifyPropertyChanged(NameOf(EndMediaId))
				End If
			End Set
		End Property
		Private _EndMediaId As Integer

		Public Property AttributesStationId As Integer
			Get
				Return _AttributesStationId
			End Get
			Set(value As Integer)
				If Not _AttributesStationId.Equals(value) Then
					_AttributesStationId = value

					NotifyPropertyChanged(NameOf(AttributesStationId))
				End If
			End Set
		End Property
		Private _AttributesStationId As Integer

		Public Property AdvertLinesStationId As Integer?
			Get
				Return _AdvertLinesStationId
			End Get
			Set(value As Integer?)
				' While no station id is held, every assignment, Nothing included, is stored and
				' notified; once one is held, Nullable Equals skips equal values.
				If Not _AdvertLinesStationId.HasValue OrElse Not _AdvertLinesStationId.Equals(value) Then
					_AdvertLinesStationId = value

					NotifyPropertyChanged(NameOf(AdvertLinesStationId))
				End If
			End Set
		End Property
		Private _AdvertLinesStationId As Integer?

		Public Property UseTitle As Boolean
			Get
				Return _UseTitle
			End Get
			Set(value As Boolean)
				If Not _UseTitle.Equals(value) Then
					_UseTitle = value

					NotifyPropertyChanged(NameOf(UseTitle))
				End If
			End Set
		End Property
		Private _UseTitle As Boolean

		Public Property Title As String
			Get
				Return _Title
			End Get
			Set(value As String)
				' While Title is Nothing any assignment notifies; after that String.Equals
				' compares ordinally, so a change of letter case alone still notifies.
				If _Title Is Nothing OrElse Not _Title.Equals(value) Then
					_Title = value

					NotifyPropertyChanged(NameOf(Title))
				End If
			End Set
		End Property
		Private _Title As String

		Public Property UseStartDate As Boolean
			Get
				Return _UseStartDate
			End Get
			Set(value As Boolean)
				If Not _UseStartDate.Equals(value) Then
					_UseStartDate = value

					NotifyPropertyChanged(NameOf(UseStartDate))
				End If
			End Set
		End Property
		Private _UseStartDate As Boolean

		Public Property StartDateUtc As DateTime
			Get
				Return _StartDateUtc
			End Get
			Set(value As DateTime)
				' DateTime.Equals compares ticks only, so assigning the same tick value with a
				' different Kind is ignored and the old Kind stays.
				If Not _StartDateUtc.Equals(value) Then
					_StartDateUtc = value

					NotifyPropertyChanged(NameOf(StartDateUtc))
				End If
			End Set
		End Property
		Private _StartDateUtc As DateTime

		Public Property UseEndDate As Boolean
			Get
				Return _UseEndDate
			End Get
			Set(value As Boolean)
				If Not _UseEndDate.Equals(value) Then
					_UseEndDate = value

					NotifyPropertyChanged(NameOf(UseEndDate))
				End If
			End Set
		End Property
		Private _UseEndDate As Boolean

		Public Property EndDateUtc As DateTime
			Get
				Return _EndDateUtc
			End Get
			Set(value As DateTime)
				If Not _EndDateUtc.Equals(value) Then
					_EndDateUtc = value

					NotifyPropertyChanged(NameOf(EndDateUtc))
				End If
			End Set
		End Property
		Private _EndDateUtc As DateTime

		Public Property UseMediaRange As Boolean
			Get
				Return _UseMediaRange
			End Get
			Set(value As Boolean)
				If Not _UseMediaRange.Equals(value) Then
					_UseMediaRange = value

					NotifyPropertyChanged(NameOf(UseMediaRange))
				End If
			End Set
		End Property
		Private _UseMediaRange As Boolean

		Public Property AdditionalInfo As MyriadCore6.MediaItemAdditionalInfoEnum
			Get
				Return _AdditionalInfo
			End Get
			Set(value As MyriadCore6.MediaItemAdditionalInfoEnum)
				If Not _AdditionalInfo.Equals(value) Then
					_AdditionalInfo = value

					NotifyPropertyChanged(NameOf(AdditionalInfo))
				End If
			End Set
		End Property
		Private _AdditionalInfo As MyriadCore6.MediaItemAdditionalInfoEnum

		Public Property BypassDateHourRestrictions As Boolean
			Get
				Return _BypassDateHourRestrictions
			End Get
			Set(value As Boolean)
				If Not _BypassDateHourRestrictions.Equals(value) Then
					_BypassDateHourRestrictions = value

					NotifyPropertyChanged(NameOf(BypassDateHourRestrictions))
				End If
			End Set
		End Property
		Private _BypassDateHourRestrictions As Boolean

		Public Property UseAdvertiserName As Boolean
			Get
				Return _UseAdvertiserName
			End Get
			Set(value As Boolean)
				If Not _UseAdvertiserName.Equals(value) Then
					_UseAdvertiserName = value

					NotifyPropertyChanged(NameOf(UseAdvertiserName))
				End If
			End Set
		End Property
		Private _UseAdvertiserName As Boolean

		Public Property AdvertiserName As String
			Get
				Return _AdvertiserName
			End Get
			Set(value As String)
				' Same rule as Title: a current value of Nothing always lets the assignment
				' through and notifies.
				If _AdvertiserName Is Nothing OrElse Not _AdvertiserName.Equals(value) Then
					_AdvertiserName = value

					NotifyPropertyChanged(NameOf(AdvertiserName))
				End If
			End Set
		End Property
		Private _AdvertiserName As String

		Public Property UseCategory As Boolean
			Get
				Return _UseCategory
			End Get
			Set(value As Boolean)
				If Not _UseCategory.Equals(value) Then
					_UseCategory = value

					NotifyPropertyChanged(NameOf(UseCategory))
				End If
			End Set
		End Property
		Private _UseCategory As Boolean

		Public Property CategoryNumber As Integer
			Get
				Return _CategoryNumber
			End Get
			Set(value As Integer)
				If Not _CategoryNumber.Equals(value) Then
					_CategoryNumber = value

					NotifyPropertyChanged(NameOf(CategoryNumber))
				End If
			End Set
		End Property
		Private _CategoryNumber As Integer


#End Region

	End Class
End Namespace
