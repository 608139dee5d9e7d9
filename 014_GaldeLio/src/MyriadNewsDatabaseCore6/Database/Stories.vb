Namespace MyriadNewsDatabaseCore6.Database

    ''' <summary>
    ''' The Stories table: its column names, which the readers take by NameOf.
    ''' </summary>
    Public NotInheritable Class Stories

        Public Enum TableFieldNames
            Reference
            SourceReference
            CreateDateUtc
            Category
            Priority
            HasHighlightWords
            Flags
            Title
            Author
            Body
            BodyShort
            WebTitle
            WebSubTitle
            WebBody
            WebBodyShort
            DABBody
            OutCue
            Cut
            OriginalAudioFile
            ExternalReference
            Notes
            LastModifiedUtc
            StartDateUtc
            EndDateUtc
            KillDateUtc
        End Enum

    End Class

End Namespace
