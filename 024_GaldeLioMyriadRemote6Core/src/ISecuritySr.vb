' Declares multi-factor sign-in calls: a synchronous settings read, plus asynchronous
' one-time-password enrolment and disabling, each checked against a code the user enters.
Imports GaldeLio.Common6
Imports System.Threading.Tasks

Public Interface ISecuritySr
    Class MFASettingsResult : Inherits ResultBase
        Property OTPIssuer As String
        Property OTPLabel As String
        Property IsMFAEnabled As Boolean
        Property IsMFAEnabledLocalAuth As Boolean
        Property IsMFAEnabledRemoteAuth As Boolean
        Property IsMFARequiredRemoteAuth As Boolean

        Sub New()
            MyBase.New
        End Sub

        ''' <summary>
        ''' Sets only FailMessage, and the parameterless base constructor runs implicitly first.
        ''' </summary>
        Sub New(failMessage As String)
            Me.FailMessage = failMessage
        End Sub

        Sub New(ex As Exception)
            MyBase.new(ex)
        End Sub
    End Class

    Function GetMFASettings() As MFASettingsResult
    Function OTPStartEnrol() As Task(Of StringResult)
    Function OTPCompleteEnrol(userCode As String) As Task(Of BooleanResult)
    Function OTPDisable(userCode As String) As Task(Of BooleanResult)
End Interface
