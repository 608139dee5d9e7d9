Imports GaldeLio.Multimedia6

Namespace Mixer

    ''' <summary>
    ''' The studio mixer as the playout sees it: the programme and control room meter levels it
    ''' reports.
    ''' </summary>
    Public Class MixerInterface

        Public Event MeterLevelsChanged(sender As MixerInterface, programLevel As LevelsStructure, controlRoomLevel As LevelsStructure)

        ''' <summary>
        ''' Hands on new meter levels read from the mixer.
        ''' </summary>
        Protected Sub OnMeterLevelsChanged(programLevel As LevelsStructure, controlRoomLevel As LevelsStructure)
            RaiseEvent MeterLevelsChanged(Me, programLevel, controlRoomLevel)
        End Sub

    End Class

End Namespace
