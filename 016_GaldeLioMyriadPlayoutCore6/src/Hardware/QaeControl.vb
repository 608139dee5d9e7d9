' Wraps a single control action as a line assignment that converts to and from XML, matches on
' equal actions and is checked for validity. Action is a plain auto-property that raises no change
' notification, and the parameterless constructor sets it to Go.
Imports GaldeLio.Common6

Namespace Hardware
	Public Class QaeControl
		Inherits LineAssignmentBase

		Public Enum ActionEnum
			''' <summary>
			''' Values are explicit and sparse, so a number in the gaps, such as 2, can be parsed
			''' from XML but fails IsValid.
			''' </summary>
			Go = 1

			Pause = 5

			Dump = 6

			ChainType = 7

			Standby = 256

			QueryMode = 257

			LiveAssist = 258

			AutoFade = 260

			ToggleMode = 271

		End Enum

		Public Overrides ReadOnly Property AssignmentType As HardwareManagerBase.LineAssignmentTypeEnum
			Get
				Return HardwareManagerBase.LineAssignmentTypeEnum.QaeControl
			End Get
		End Property

		Public Property Action As ActionEnum

		Public Overrides Property Xml As XElement
			Get
				Const xnQaeControl As String = "qaeControl"
				Const xnAction As String = "action"
				Dim xParent As XElement
				Dim xChild As XElement

				xParent = New XElement(XName.Get(xnQaeControl))
				xChild = New XElement(XName.Get(xnAction))
				' Enum content is written as its member name, such as AutoFade, which the setter's
				' case-insensitive parse reads back.
				xChild.Add(Action)
				xParent.Add(xChild)
				Return xParent

			End Get
			Set(value As XElement)
				Const xnAction As String = "action"
				Dim xe As XElement

				xe = (From a As XElement In value.Descendants(XName.Get(xnAction)) Select a).FirstOrDefault
				If xe IsNot Nothing Then
					[Enum].TryParse(xe.Value, True, Action)
				End If

			End Set
		End Property

		Public Overrides Function IsSame(assignment As LineAssignmentBase) As Boolean
			If assignment.AssignmentType <> AssignmentType Then Return False
			Dim e As QaeControl = assignment
			Return e.Action = Action
		End Function

		Public Sub New()
			Action = ActionEnum.Go
		End Sub

		Public Sub New(action As ActionEnum)
			Me.Action = action
		End Sub

		Public Overrides Function ToString() As String
			Return String.Format(My.Resources.PlayoutStringResources.InterpolatedValueText, EnumDescription(Action))
		End Function

		Public Overrides ReadOnly Property IsValid As Boolean
			Get
				Return [Enum].IsDefined(GetType(ActionEnum), Action)
			End Get
		End Property

	End Class
End Namespace
