' Adds to the partial MediaImporter class, which implements INotifyPropertyChanged, a nested
' enumeration naming media fields such as title, artists, timing markers, dates and CR-prefixed
' entries.
Imports System.ComponentModel
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadDatabaseCore6.MediaImportWizard
Imports GaldeLio.MyriadMediaEngineCore6

Namespace MediaImportWizard
Partial Public Class MediaImporter
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' No member sets an explicit value, so each one's value is its position counting from zero:
    ''' Title is 0, Artist1 is 1 and BoundMediaPosition is 62. Inserting or reordering members
    ''' renumbers every later member wherever the values are stored as integers.
    ''' </summary>
    Public Enum MediaFieldEnum
        Title
        Artist1
        Artist2
        Artist3
        Artist4
        Artist5
        AllArtists
        Description
        Album
        Category
        MediaId
        AudioStart
        AudioEnd
        IntroStart
        IntroEnd
        HookStart
        HookEnd
        Extro
        EndType
        Filename
        ItemType
        ExternalReference
        SourceReference
        MusicBrainzId
        CustomField
        StartDate
        EndDate
        DeleteDate
        DisplayAs
        DisplayBy
        Image
        IsSweeper
        Notes
        CRComposer
        CRTitle
        CRISRC
        CRLicense
        CRLyricist
        CRPerformer
        CRPromoter
        CRPRS
        CRPublisher
        CRRecordingNumber
        CRRecordLabel
        CRCustom1
        CRCustom2
        CRCustom3
        CRCustom4
        Year
        RelativeTimings
        Custom
        Type
        Gender
        Era
        Tags
        Energy
        Tempo
        Texture
        Mood
        Burnout
        SecondaryCategory
        ''' <summary>
        ''' Adding new members after BoundMediaPosition leaves every existing numeric value
        ''' unchanged.
        ''' </summary>
        BoundMediaId
        BoundMediaPosition
    End Enum

End Class
End Namespace
