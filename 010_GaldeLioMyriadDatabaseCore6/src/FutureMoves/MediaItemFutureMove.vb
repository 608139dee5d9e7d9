' Models a pending change to a media item as a bindable object and stores it in, and restores it
' from, an XML element. Each property setter returns early when the value is unchanged and
' otherwise raises PropertyChanged with the property's name. GetXml writes the station, the
' optional description, the move time and play count, the settings as JSON in CDATA, and the
' status. SetXml reads the same element names back through the setters, which raises change
' events, and returns the same instance for chaining. Reference and MediaId are not part of the
' XML.
Imports System.ComponentModel
Imports System.Xml.Linq
Imports Newtonsoft.Json
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadMediaEngineCore6

Namespace FutureMoves

	Public Class MediaItemFutureMove
		Implements INotifyPropertyChanged

		Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

		Protected Friend Sub NotifyPropertyChanged(propName As String)
			RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
		End Sub

#Region "Properties"

		Private _Reference As Integer
		Public Property Reference() As Integer
			Get
				Return _Reference
			End Get
			Set(ByVal value As Integer)
				If _Reference = value Then Return
				_Reference = value
				NotifyPropertyChanged("Reference")
			End Set
		End Property

		Private _MediaId As Integer
		Public Property MediaId() As Integer
			Get
				Return _MediaId
			End Get
			Set(value As Integer)
				If _MediaId = value Then Return
				_MediaId = value
				NotifyPropertyChanged("MediaId")
			End Set
		End Property

		Private _StationId As Integer
		Public Property StationId() As Integer
			Get
				Return _StationId
			End Get
			Set(value As Integer)
				If _StationId = value Then Return
				_StationId = value
				NotifyPropertyChanged("StationId")
			End Set
		End Property

		Private _Description As String
		Public Property Description() As String
			Get
				Return _Description
			End Get
			Set(value As String)
				' The guard only applies once a value is held, so going from Nothing to Nothing or
				' to an empty string still raises the event.
				If _Description IsNot Nothing AndAlso _Description = value Then Return
				_Description = value
				NotifyPropertyChanged("Description")
			End Set
		End Property


		Private _Settings As MediaItemFutureMoveSettings
		Public Property Settings() As MediaItemFutureMoveSettings
			Get
				Return _Settings
			End Get
			Set(value As MediaItemFutureMoveSettings)
				' No Equals override is shown on the settings class, so this compares by reference
				' and any new settings instance counts as a change.
				If _Settings IsNot Nothing AndAlso _Settings.Equals(value) Then Return
				_Settings = value
				NotifyPropertyChanged("Settings")
			End Set
		End Property

		Private _MoveDateTimeUtc? As DateTime
		Public Property MoveDateTimeUtc() As DateTime?
			Get
				Return _MoveDateTimeUtc
			End Get
			Set(value As DateTime?)
				' When no value is held, assigning Nothing still notifies; with a value held,
				' Nullable equality compares the dates themselves.
				If _MoveDateTimeUtc.HasValue AndAlso _MoveDateTimeUtc.Equals(value) Then Return
				_MoveDateTimeUtc = value
				NotifyPropertyChanged("MoveDateTimeUtc")
			End Set
		End Property

		Private _MovePlays? As Integer
		Public Property MovePlays() As Integer?
			Get
				Return _MovePlays
			End Get
			Set(value As Integer?)
				If _MovePlays.HasValue AndAlso _MovePlays.Equals(value) Then Return
				_MovePlays = value
				NotifyPropertyChanged("MovePlays")
			End Set
		End Property

		Private _Status As FutureMoveStatusEnum
		Public Property Status() As FutureMoveStatusEnum
			Get
				Return _Status
			End Get
			Set(value As FutureMoveStatusEnum)
				If _Status = value Then Return
				_Status = value
				NotifyPropertyChanged("Status")
			End Set
		End Property

#End Region

		Public Function GetXml() As XElement
			Dim el As XElement = <futureMove></futureMove>
			' Adding an empty string makes the element non-empty, so it is written with separate
			' start and end tags.
			el.Add(String.Empty)

			With el
				.Add(XmlFn.ToXElement(StationId, "stationId"))
				If Not String.IsNullOrWhiteSpace(Description) Then _
					.Add(XmlFn.ToXElementCData(Description, "description"))

				If MoveDateTimeUtc IsNot Nothing Then
					.Add(XmlFn.ToXElement(MoveDateTimeUtc.Value, "moveDateTimeUtc"))
				End If

				If MovePlays IsNot Nothing Then
					.Add(XmlFn.ToXElement(MovePlays.Value, "movePlays"))
				End If

				If Settings IsNot Nothing Then
					' Settings are stored as a JSON string inside CDATA, so the attribute lists do
					' not need their own XML schema.
					.Add(XmlFn.ToXElementCData(JsonConvert.SerializeObject(Settings), "settings"))
				End If

				.Add(XmlFn.ToXElement(Status, "status"))

			End With

			Return el

		End Function


		Public Function SetXml(el As XElement) As MediaItemFutureMove
			If el Is Nothing Then Return Me

			' A missing station becomes 0 and a missing description becomes an empty string, so
			' both overwrite whatever was there before.
			StationId = XmlFn.ReadSettingFromXml(Of Integer)(el, "stationId", 0)
			Description = XmlFn.ReadSettingFromXml(el, "description", "")

			Dim dt As DateTime = XmlFn.ReadSettingFromXml(el, "moveDateTimeUtc", DateTime.MinValue)

			' DateTime.MinValue marks an absent date. In that case the existing MoveDateTimeUtc is
			' kept, not cleared. SpecifyKind only tags the parsed value as UTC and does not shift
			' it.
			If dt > DateTime.MinValue Then
				MoveDateTimeUtc = DateTime.SpecifyKind(dt, DateTimeKind.Utc)
			End If

			Dim mp As Integer = XmlFn.ReadSettingFromXml(el, "movePlays", 0)

			' A play count of 0 or less is treated as absent and leaves the current MovePlays
			' unchanged.
			If mp > 0 Then
				MovePlays = mp
			End If


			Dim settingsValue As String = XmlFn.ReadSettingFromXml(el, "settings", String.Empty)
			If Not String.IsNullOrWhiteSpace(settingsValue) Then
				' Malformed JSON, like a missing or blank settings element, gives fresh empty
				' settings rather than an error.
				Try
					Settings = JsonConvert.DeserializeObject(Of MediaItemFutureMoveSettings)(settingsValue)
				Catch ex As Exception
					Settings = New MediaItemFutureMoveSettings
				End Try
			Else
				Settings = New MediaItemFutureMoveSettings
			End If

			' A missing status defaults to Pending.
			Status = XmlFn.ReadSettingFromXml(Of FutureMoveStatusEnum)(el, "status", FutureMoveStatusEnum.Pending)

			Return Me
		End Function

	End Class

	Public Class MediaItemFutureMoveSettings
		Implements INotifyPropertyChanged

		Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

		Protected Friend Sub NotifyPropertyChanged(propName As String)
			RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
		End Sub

#Region "Properties"

		''' <summary>
		''' Both lists start empty, so callers can add to them without a null check.
		''' </summary>
		Private _AttributesToRemove As New List(Of ItemAttribute)
		Public Property AttributesToRemove() As List(Of ItemAttribute)
			Get
				Return _AttributesToRemove
			End Get

			Set(value As List(Of ItemAttribute))
				' Only replacing the list raises an event. Adding or removing items in the
				' existing list does not.
				If ReferenceEquals(_AttributesToRemove, value) Then Return
				_AttributesToRemove = value
				NotifyPropertyChanged("AttributesToRemove")
			End Set
		End Property

		Private _AttributesToAdd As New List(Of ItemAttribute)
		Public Property AttributesToAdd() As List(Of ItemAttribute)
			Get
				Return _AttributesToAdd
			End Get

			Set(value As List(Of ItemAttribute))
				If ReferenceEquals(_AttributesToAdd, value) Then Return
				_AttributesToAdd = value
				NotifyPropertyChanged("AttributesToAdd")
			End Set
		End Property

#End Region


	End Class

End Namespace
