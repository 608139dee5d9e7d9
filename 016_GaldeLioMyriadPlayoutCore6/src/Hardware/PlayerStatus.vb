' Describes a player status line assignment made of a player number (PlayerIndex) and a playback
' state (Display). Display drives DisplayValue, its integer form, and raises change notifications
' for both. Xml writes a playerStatus element with display and playerIndex children and reads them
' back from any depth, while IsSame compares the pair and IsValid checks the state.
Imports GaldeLio.Common6

Namespace Hardware
	Public Class PlayerStatus
		Inherits LineAssignmentStatusBase

		Public Enum DisplayEnum
			Stopped

			Playing

			PreIntro

			DuringIntro

			AnyIntro

			DuringMain

			PreExtroFirstStage

			PreExtroSecondStage

			AnyPreExtro

			AnyMain

			AfterExtro

			StoppedOrExtroFlash

			PlayingOrExtroFlash

			PreviewMode

			HasItem

			HasItemOrExtroFlash
		End Enum

		Public Overrides ReadOnly Property AssignmentType As HardwareManagerBase.LineAssignmentTypeEnum
			Get
				Return HardwareManagerBase.LineAssignmentTypeEnum.PlayerStatus
			End Get
		End Property

		Public Property PlayerIndex As Integer

		Public Property Display As DisplayEnum
			Get
				Return _Display
			End Get
			Set(value As DisplayEnum)
				' Notifications fire only on an actual change, and DisplayValue is notified too
				' because it comes from the same field.
				If Not _Display.Equals(value) Then
					_Display = value
					NotifyPropertyChanged(NameOf(Display))
					NotifyPropertyChanged(NameOf(DisplayValue))
				End If
			End Set
		End Property

		Public Overrides ReadOnly Property DisplayValue As Integer
			Get
				' Returns the enum's underlying number, counting from Stopped as 0, so AfterExtro
				' gives 10.
				Return _Display
			End Get
		End Property

		Public Overrides Property Xml As XElement
			Get
				Const xnPlayerStatus As String = "playerStatus"
				Const xnDisplay As String = "display"
				Const xnPlayerIndex As String = "playerIndex"
				Dim xParent As XElement
				Dim xChild As XElement

				xParent = New XElement(XName.Get(xnPlayerStatus))
				xChild = New XElement(XName.Get(xnDisplay))
				xChild.Add(Display)
				xParent.Add(xChild)
				xChild = New XElement(XName.Get(xnPlayerIndex))
				xChild.Add(PlayerIndex)
				xParent.Add(xChild)
				Return xParent

			End Get
			Set(value As XElement)
				Const xnDisplay As String = "display"
				Const xnPlayerIndex As String = "playerIndex"

				Dim xe As XElement

				xe = (From d As XElement In value.Descendants(XName.Get(xnDisplay)) Select d).FirstOrDefault
				If xe IsNot Nothing Then
					' Parsing ignores case and also accepts numbers, so "duringmain" and "5" both
					' give DuringMain; a number outside the enum, such as "99", still parses and
					' is then reported by IsValid.
					[Enum].TryParse(xe.Value, True, Display)
				End If

				xe = (From e As XElement In value.Descendants(XName.Get(xnPlayerIndex)) Select e).FirstOrDefault
				If xe IsNot Nothing Then
					' The text is converted implicitly to Integer, so a non-numeric value raises a
					' conversion exception.
					PlayerIndex = xe.Value
				End If
			End Set
		End Property

		Public Overrides Function IsSame(assignment As LineAssignmentBase) As Boolean
			' The type check comes first so that the conversion to PlayerStatus below runs only on
			' a matching assignment.
			If assignment.AssignmentType <> AssignmentType Then Return False
			Dim e As PlayerStatus = assignment

			Return e.Display = Display And e.PlayerIndex = PlayerIndex
		End Function

		Public Sub New(display As DisplayEnum, playerIndex As Integer)
			Me.Display = display
			Me.PlayerIndex = playerIndex
		End Sub


		Public Overrides Function ToString() As String
			Return String.Format(My.Resources.PlayoutStringResources.MediaPlayer0Is1Text, PlayerIndex, EnumDescription(Display))
		End Function

		Public Overrides ReadOnly Property IsValid As Boolean
			Get
				Return [Enum].IsDefined(GetType(DisplayEnum), Display)
			End Get
		End Property

		Private _Display As DisplayEnum = DisplayEnum.Playing
	End Class
End Namespace
