' Wraps one Advert as a media-item view model, handing the advert's MediaItem to the base and
' exposing advert-level values for display and serialisation. Schedule values such as dates, break
' position and tail media come from the first advert line alone and fall back to Nothing when
' there are no lines. Only Advert and SchedulingStatus hold state and raise change notifications;
' the other properties are computed on each read.
Imports GaldeLio.MyriadPublicData.Core

Imports System.Runtime.Serialization
Imports GaldeLio.MyriadCore6

Namespace Adverts

	Public Class AdvertViewModel
		Inherits MediaItemViewModel

#Region "Constructors"

		''' <summary>
		''' theAdvert must not be Nothing, because its MediaItem is read first; the base constructor
		''' runs before Advert is assigned, so Advert is still Nothing during base construction.
		''' </summary>
		Public Sub New(ByVal theAdvert As Advert)
			MyBase.New(theAdvert.MediaItem, (False))
			Me.Advert = theAdvert
		End Sub

#End Region

#Region "Public properties"

		<DataMember>
		Public Property Advert As Advert
			Get
				Return _Advert
			End Get
			Private Set(value As Advert)
				' While no advert is held, any assignment notifies; after that Equals decides, so
				' an equal advert leaves the field and listeners untouched.
				If _Advert Is Nothing OrElse Not _Advert.Equals(value) Then
					_Advert = value

					NotifyPropertyChanged(NameOf(Advert))
				End If
			End Set
		End Property
		Private _Advert As Advert

		''' <summary>
		''' Shadows hides the base member only for callers typed as AdvertViewModel; through a
		''' base-typed reference the raw name comes back without the placeholder.
		''' </summary>
		<DataMember>
		Public Shadows ReadOnly Property FirstCategoryAttributeName As String
			Get
				Dim category As String = MyBase.FirstCategoryAttributeName
				If String.IsNullOrWhiteSpace(category) Then category = My.Resources.DatabaseResources.NoneSlashHeldText
				Return category
			End Get
		End Property

		''' <summary>
		''' Tests the base value rather than the shadowed one, because the shadowed one replaces a
		''' blank name with the placeholder text.
		''' </summary>
		Public ReadOnly Property HasCategoryAttribute As Boolean
			Get
				Return Not String.IsNullOrWhiteSpace(MyBase.FirstCategoryAttributeName)
			End Get
		End Property

		<DataMember>
		Public ReadOnly Property AdvertiserName As String
			Get
				' Null-conditional access yields Nothing when either Advertiser or its
				' AdvertiserInfo is missing.
				Return Advert.Advertiser?.AdvertiserInfo?.ArtistName
			End Get
		End Property

		Public ReadOnly Property Duration As TimeSpan
			Get
				Return RoundUpToSecond(TotalLength)
			End Get
		End Property

		<DataMember>
		Public ReadOnly Property StartDate As Date?
			Get
				If Advert.Lines.Any Then
					Return Advert.Lines.First.StartDateUtc
				Else
					Return Nothing
				End If
			End Get
		End Property

		<DataMember>
		Public ReadOnly Property EndDate As Date?
			Get
				If Advert.Lines.Any Then
					Return Advert.Lines.First.EndDateUtc
				Else
					Return Nothing
				End If
			End Get
		End Property

		<DataMember>
		Public ReadOnly Property PositionInBreak As AdvertLine.PositionInBreakEnum?
			Get
				If Advert.Lines.Any Then
					Return Advert.Lines.First.PositionInBreak
				Else
					Return Nothing
				End If
			End Get
		End Property

		<DataMember>
		Public ReadOnly Property TailMediaId As Integer?
			Get
				If Advert.Lines.Any Then
					' Nothing is returned both when there are no lines and when the first line
					' does not use a tail item.
					If Advert.Lines.First.UseTailMediaItem Then
						Return Advert.Lines.First.TailMediaId
					Else
						Return Nothing
					End If
				Else
					Return Nothing
				End If
			End Get
		End Property

		<DataMember>
		Public Property SchedulingStatus As SchedulableStatusEnum
			Get
				Return _SchedulingStatus
			End Get
			Set(value As SchedulableStatusEnum)
				If Not _SchedulingStatus.Equals(value) Then
					_SchedulingStatus = value

					NotifyPropertyChanged(NameOf(SchedulingStatus))
				End If
			End Set
		End Property
		Private _SchedulingStatus As SchedulableStatusEnum

		<DataMember>
		Public ReadOnly Property SchedulingText As String
			Get
				Dim text As String
				' NotSet maps to an empty string; any other status uses its EnumDescription text.
				If SchedulingStatus = SchedulableStatusEnum.NotSet Then
					text = ""
				Else
					text = SchedulingStatus.EnumDescription
				End If
				Return text
			End Get
		End Property

#End Region

	End Class
End Namespace
