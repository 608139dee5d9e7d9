' Extends the audio player's position event data with the player's current level readings so one
' client message can carry played time, remaining time, percent and levels together, as
' MediaPlayerHost sends it.
Imports System.Runtime.Serialization
Imports GaldeLio.Multimedia6

Namespace Connections.SignalR

    Public NotInheritable Class PositionLevelChangedEventArgs
        Inherits SmoothStream6.AudioPlayer.PositionChangedEventArgs

        Private _Levels As LevelsStructure
        ''' <summary>
        ''' EmitDefaultValue False omits Levels from serialized output whenever it holds its type's
        ''' default.
        ''' </summary>
        <DataMember(EmitDefaultValue:=False)>
        Public Property Levels As LevelsStructure
            Get
                Return _Levels
            End Get
            Set(value As LevelsStructure)
                _Levels = value
            End Set
        End Property

        Public Sub New()
        End Sub

        Public Sub New(played As TimeSpan, remaining As TimeSpan, overallPercent As Double, newLevels As LevelsStructure)
            MyBase.New(played, remaining, overallPercent)
            Me.Levels = newLevels
        End Sub

        Public Overrides Function ToString() As String
            ' The text shows only played, remaining and percent; Levels is not included.
            Return String.Format("played:{0} remain:{1} percent:{2}", PlayedTime.ToString, RemainingTime.ToString, Percent.ToString)
        End Function
    End Class
End Namespace
