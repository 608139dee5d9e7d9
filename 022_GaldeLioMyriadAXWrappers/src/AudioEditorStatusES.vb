''' <summary>
''' The audio editor's own status codes, as its callers compare them with
''' <see cref="PSQAudioEditorAx.Status"/>: 0 idle, 1 playing, then the moment a play is about to stop.
''' </summary>
Public Enum AudioEditorStatusES
    ES_PSQAUDIOEDITOR_IDLE = 0
    ES_PSQAUDIOEDITOR_PLAY = 1
    ES_PSQAUDIOEDITOR_PLAY_ABOUT_TO_STOP = 66
End Enum
