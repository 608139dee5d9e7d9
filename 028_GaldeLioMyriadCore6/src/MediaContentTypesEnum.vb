Imports System.ComponentModel

''' <summary>
''' Not a Flags enum, and there is no member for 0, so a default value has no name. Values are
''' grouped by hex range: &amp;H1xxx streams and line in, &amp;H20xx media lists, &amp;H21xx
''' split groups. Compare by equality: AudioStream And AudioFile is nonzero.
''' </summary>
Public Enum MediaContentTypesEnum
    <Description("Audio file")> AudioFile = &H1&
    <Description("Video file")> VideoFile = &H2&

    <Description("External audio file")> ExternalAudioFile = &H101&

    <Description("Audio stream")> AudioStream = &H1001&
    <Description("Video stream")> VideoStream = &H1002&

    <Description("Audio Line in")> AudioLineIn = &H1501&

#Region "Media lists"

    ''' <summary>
    ''' &amp;H2008 = 8200.
    ''' </summary>
    <Description("Per Station item")> MediaListPerStation = &H2008&

    <Description("Media list")> MediaListAll = &H2010&
    <Description("Rotating item")> MediaListRotate = &H2020&
    <Description("Random item")> MediaListRandom = &H2040&


#End Region '----------------------------------------------------------------------------

#Region "Split Groups"

    ''' <summary>
    ''' &amp;H2110 = 8464.
    ''' </summary>
    <Description("Split playout group")> SplitGroup = &H2110&
    <Description("Network Split playout group")> NetworkSplitGroup = &H2120&

#End Region '-----------------------------------------------------------------------------------------------


    ''' <summary>
    ''' Command is &amp;H8000 = 32768.
    ''' </summary>
    Command = &H8000&      ' 1000 0000 0000 0000


End Enum
