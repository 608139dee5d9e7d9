Imports System.ComponentModel
Imports GaldeLio.MyriadCore6.Connections
Imports GaldeLio.MyriadDatabaseCore6

Namespace Connections

    ''' <summary>
    ''' A connection from the playout engine to something outside it (split manager, on-air
    ''' playout program, encoders...): its state, and what the engine sends through it.
    ''' </summary>
    Public Interface IMyriadConnection
        Inherits INotifyPropertyChanged

        Enum StatusEnum
            NotConnected
            ConnectionRequested
            Connected
            ConnectionFailed
        End Enum

        ReadOnly Property ConnectionType As ConnectionTypeEnum
        ReadOnly Property IsBasicConnection As Boolean
        ReadOnly Property ServerInformation As String
        ReadOnly Property StationId As Integer
        ReadOnly Property Settings As Stations.Settings.Connections.SettingsBase
        ReadOnly Property IsConnected As Boolean
        ReadOnly Property IsConnectionRequested As Boolean
        ReadOnly Property ConnectionStatus As StatusEnum

        Event IsConnectedChangedEvent(sender As MyriadConnectionBase)

        Function RequestConnection(silentMode As Boolean) As Boolean
        Function ReleaseConnectionAsync(reason As OnAirControl.ReleaseReasonEnum) As Task

        Function SendAllInfoAsync() As Task
        Function SendCurrentShowInfoAsync() As Task(Of Boolean)
        Function SendCurrentAndNextLogItemsAsync() As Task
        Function SendSocialMessageAsync(reference As String, message As String, source As SendSocialMessageSourceEnum) As Task(Of Boolean)

    End Interface

End Namespace
