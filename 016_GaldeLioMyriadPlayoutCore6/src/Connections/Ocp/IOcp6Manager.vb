' Declares the contract a playout player uses to push station state to OCP and to register for OCP
' station callbacks. Each push call is keyed by a station reference string and returns a
' BooleanResult synchronously, while registration is the only asynchronous member.
' SetAllInformation carries user, show and now-playing data in a single call.
Imports System.Threading.Tasks
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6.Ocp

Namespace Connections.Ocp
Public Interface IOcp6Manager
    ' message from player to OCP
    Function SetControllerInformation(stationReference As String, controllerInformation As MyriadDatabaseCore6.LocationInfo) As BooleanResult
    Function SetNowPlaying(stationReference As String, items As List(Of MyriadDatabaseCore6.LogItem)) As BooleanResult
    Function SetCurrentShowInformation(stationReference As String, info As MyriadCore6.NowPlaying.ShowInformation) As BooleanResult
    Function SetCurrentUser(stationReference As String, user As MyriadDatabaseCore6.MyriadUser) As BooleanResult
    Function SetAllInformation(stationReference As String, currentUser As MyriadDatabaseCore6.MyriadUser, info As MyriadCore6.NowPlaying.ShowInformation, nowPlayingItems As List(Of MyriadDatabaseCore6.LogItem)) As BooleanResult
    Function SendSocialMessage(stationReference As String, destinations As String, message As String, source As SendSocialMessageSourceEnum) As BooleanResult

    'registering for OCP notifications
    Class RegisterForCallbacksResult
        Inherits ResultBase

        Property Result As RegisterResultEnum
        Property CurrentStatus As MyriadCore6.Ocp.Station.OcpStationOutputsStatusEnum

        ''' <summary>
        ''' With this constructor Result keeps its default, the first member Ok, so a result built
        ''' this way reads as success until Result is assigned.
        ''' </summary>
        Sub New()
        End Sub

        Sub New(result As RegisterResultEnum)
            Me.Result = result
        End Sub

        ''' <summary>
        ''' FailMessage is inherited from ResultBase, and this is the only constructor here that
        ''' sets it.
        ''' </summary>
        Sub New(result As RegisterResultEnum, failMessage As String)
            Me.Result = result
            Me.FailMessage = failMessage
        End Sub

        Enum RegisterResultEnum
            Ok
            StationNotFound
            FailedToRegister
        End Enum
    End Class

    Function RegisterForOcpStationCallbacks(stationReference As String) As Task(Of RegisterForCallbacksResult)

End Interface
End Namespace
