' Defines a weighted voice-link phrase with flags for what it contains and needs, and a versioned
' container that groups such phrases into station, previous-song and next-song lists. Phrase
' properties carry serialization attributes, so flags left False or at zero are omitted from the
' output and Reference is written by its enum name.
Imports GaldeLio.Common6

Public Class AiVoiceLinkPhrase

    Public Sub New()
    End Sub
    ''' <summary>
    ''' Takes the weighting first, ahead of the phrase text; every flag stays False.
    ''' </summary>
    Public Sub New(weighting As Single, phrase As String, reference As AiVoiceLinkPhraseReferenceEnum)
        Me.Phrase = phrase
        Me.RelativeWeighting = weighting
        Me.Reference = reference
    End Sub

    <Runtime.Serialization.DataMember>
    Public Property Phrase As String

    <Runtime.Serialization.DataMember(EmitDefaultValue:=False)>
    Public Property IncludesStationName As Boolean

    <Runtime.Serialization.DataMember(EmitDefaultValue:=False)>
    Public Property IncludesStationTagLine As Boolean

    <Runtime.Serialization.DataMember(EmitDefaultValue:=False)>
    Public Property IncludesTime As Boolean

    <Runtime.Serialization.DataMember(EmitDefaultValue:=False)>
    Public Property StartsWithStationDetails As Boolean

    <Runtime.Serialization.DataMember(EmitDefaultValue:=False)>
    Public Property RequiresArtist As Boolean

    <Runtime.Serialization.DataMember(EmitDefaultValue:=False)>
    Public Property RequiresYearMode As AiVoiceLinkYearModeFlags

    <Runtime.Serialization.DataMember()>
    <Newtonsoft.Json.JsonConverter(GetType(Newtonsoft.Json.Converters.StringEnumConverter))>
    Public Property Reference As AiVoiceLinkPhraseReferenceEnum

    ''' <summary>
    ''' Matches the initializer, so 50 is the weighting when none is given.
    ''' </summary>
    <System.ComponentModel.DefaultValue(50)>
    Public Property RelativeWeighting As Single = 50

    ''' <summary>
    ''' True for every Reference except the four previous and next title and artist values, which
    ''' give False.
    ''' </summary>
    Public ReadOnly Property StartsWithItemInfo As Boolean
        Get
            Select Case Me.Reference
                Case AiVoiceLinkPhraseReferenceEnum.PrevTitle,
                    AiVoiceLinkPhraseReferenceEnum.PrevArtist,
                    AiVoiceLinkPhraseReferenceEnum.NextTitle,
                    AiVoiceLinkPhraseReferenceEnum.NextArtist
                    Return False
                Case Else
                    Return True
            End Select
        End Get
    End Property

End Class

Public Class AiVoiceLinkPhrasesCollection

    Public Property Version As Single = 6.00304F

    ''' <summary>
    ''' The three lists start as Nothing and must be assigned before use.
    ''' </summary>
    Public Property StationPhrases As List(Of AiVoiceLinkPhrase)

    Public Property PreviousSongPhrases As List(Of AiVoiceLinkPhrase)

    Public Property NextSongPhrases As List(Of AiVoiceLinkPhrase)

End Class
