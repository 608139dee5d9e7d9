' Wraps a recorder action as a line assignment. Action raises a change notification only when its
' value changes. Xml writes a recorderControl element holding an action child and reads back the
' first action element found at any depth. IsSame matches assignments of the same type and action,
' and IsValid checks that the action is a defined member.
Imports GaldeLio.Common6

Namespace Hardware
	Public Class RecorderControl
		Inherits LineAssignmentBase

		Public Enum ActionEnum
			RequestRecord

			Pause

			''' <summary>
			''' Brackets are needed because Resume is a Visual Basic keyword.
			''' </summary>
			[Resume]

			Abandon

			CloseAndSave

		End Enum

		Public Overrides ReadOnly Property AssignmentType As HardwareManagerBase.LineAssignmentTypeEnum
			Get
				Return HardwareManagerBase.LineAssignmentTypeEnum.RecorderControl
			End Get
		End Property

		Public Property Action As ActionEnum
			Get
				Return _Action
			End Get
			Set(value As ActionEnum)
				If Not _Action.Equals(value) Then
					_Action = value
					NotifyPropertyChanged(NameOf(Action))
				End If
			End Set
		End Property

		Public Overrides Property Xml As XElement
			Get
				Const xnRecorderControl As String = "recorderControl"
				Const xnAction As String = "action"
				Dim xParent As XElement
				Dim xChild As XElement

				xParent = New XElement(XName.Get(xnRecorderControl))
				xChild = New XElement(XName.Get(xnAction))
				xChild.Add(Action)
				xParent.Add(xChild)
				Return xParent

			End Get
			Set(value As XElement)
				Const xnAction As String = "action"
				Dim xe As XElement

				xe = (From a As XElement In value.Descendants(XName.Get(xnAction)) Select a).FirstOrDefault
				If xe IsNot Nothing Then
					' Case is ignored and numeric text also parses, so "closeandsave" and "4" both
					' give CloseAndSave.
					[Enum].TryParse(xe.Value, True, Action)
				End If

			End Set
		End Property

		Public Overrides Function IsSame(assignment As LineAssignmentBase) As Boolean
			If assignment.AssignmentType <> AssignmentType Then Return False
			Dim e As RecorderControl = assignment
			Return e.Action = Action
		End Function

		''' <summary>
		''' Leaves Action at the field default, RequestRecord.
		''' </summary>
		Public Sub New()
		End Sub

		Public Sub New(action As ActionEnum)
			Me.Action = action
		End Sub

		Public Overrides Function ToString() As String
			Return String.Format(My.Resources.PlayoutStringResources.ValueTheMediaRecorderText, EnumDescription(Action))
		End Function

		Public Overrides ReadOnly Property IsValid As Boolean
			Get
				Return [Enum].IsDefined(GetType(ActionEnum), Action)
			End Get
		End Property

		Private _Action As ActionEnum = ActionEnum.RequestRecord
	End Class
End Namespace
