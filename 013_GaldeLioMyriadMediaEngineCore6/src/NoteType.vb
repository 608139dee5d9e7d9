Imports System.ComponentModel

''' <summary>
''' Pairs a note category with display text.
''' </summary>
Public Class NoteType
    ''' <summary>
    ''' The values are explicit and grouped: general types are low numbers, text types run 11 to
    ''' 135, and event types start at 501. Declaration order differs from numeric order, because
    ''' RDS (16) is declared before AIVoiceLink (5).
    ''' </summary>
    Public Enum NotesTypeEnum
        'General types
        Presenter = 1
        ''' <summary>
        ''' The member stays defined, so the value 16 still converts to a name. References to it
        ''' give compiler warnings.
        ''' </summary>
        <Obsolete("Use DigitalRadio instead")>
        RDS = 16
        ''' <summary>
        ''' Members without a Description attribute carry no display text.
        ''' </summary>
        <Description("AI Voice Link script")>
        AIVoiceLink = 5

        'Text types
        <Description("Digital Radio")>
        DigitalRadio = 11
        Web = 121
        <Obsolete("Use SocialMediaLong instead")>
        <Description("Social media (short)")>
        SocialMediaShort = 131
        <Description("Social media")>
        SocialMediaLong = 135

        'Event types
        <Description("Listener Request")>
        ListenerRequest = 501
        Technical = 1001

        ''' <summary>No note type, as a missing stored value reads.</summary>
        None = 0

        ' Names other parts of the program use for the members above.
        <Description("Digital Radio")> Dab = DigitalRadio
        <Description("Digital Radio")> DabText = DigitalRadio
        <Description("Technical")> TechnicalNote = Technical

        ' Further types, numbered on.
        General = 1002
        ProgramDetailNote = 1003
        Description = 1004
        Text = 1005
        Studio = 1006
        Reminder = 1007
        JsonTextArray = 1008
        Internal = 1009
        CalendarNote = 1010
        ioLookup = 1011
        ioAnnounce = 1012
        Trivia = 1013
        Song = 1014
        Reader = 1015
        Note = 1016
        NonMatchingMedia = 1017
        Music = 1018
        AiVoiceLinkSsmlText = 1019
        AiVoiceLinkUserInstructions = 1020
        MedleyNoteType = 1021
        MessageNoteType = 1022
        PortionNumber = 1023
        ''' <summary>The text of the news story the item belongs to.</summary>
        News = 1024
        <Description("News")> Story = News
        ' Names the log and notes editors use.
        <Description("Presenter")> Notes = Presenter
        <Description("Presenter")> PresenterNotes = Presenter
        <Description("Presenter")> NotesPresenterNotes = Presenter
        <Description("Live read")> LiveRead = 1025
    End Enum
    Private _NoteType As NotesTypeEnum
    Public Property NotesType() As NotesTypeEnum
        Get
            Return _NoteType
        End Get
        Set(value As NotesTypeEnum)
            ' There is no validation or change notification, so any integer cast to the enum
            ' is accepted.
            _NoteType = value
        End Set
    End Property


    ''' <summary>
    ''' The same value as NotesType, under the name the database readers use.
    ''' </summary>
    Public Property NoteType As NotesTypeEnum
        Get
            Return NotesType
        End Get
        Set(value As NotesTypeEnum)
            NotesType = value
        End Set
    End Property

    Private _Description As String
    Public Property Description() As String
        Get
            Return _Description
        End Get
        Set(value As String)
            _Description = value
        End Set
    End Property


    ''' <summary>
    ''' This leaves NotesType at 0, which is not a defined member, and Description at Nothing.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Sub New(type As NotesTypeEnum, description As String)
        Me.NotesType = type
        Me.Description = description
    End Sub

End Class
