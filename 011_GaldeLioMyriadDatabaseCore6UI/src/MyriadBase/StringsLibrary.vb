' The captions of the add new clock dialog: the three ways a new clock can start, and its OK button.
Namespace MyriadBase
    Public NotInheritable Class StringsLibrary

        Private Sub New()
        End Sub

        Public Shared ReadOnly Property AddNewClockSelectionGoalsText As String = "Goal based: the clock is filled by the scheduler to meet its category goals"
        Public Shared ReadOnly Property AddNewClockSelectionStructuredEmpty As String = "Structured: start with an empty clock"
        Public Shared ReadOnly Property AddNewClockSelectionStructuredDefault As String = "Structured: start with the station's default lines"

        Public Shared ReadOnly Property OkButtonText As String
            Get
                Return Localisation.My.Resources.GeneralResources.OkButtonText
            End Get
        End Property

    End Class
End Namespace
