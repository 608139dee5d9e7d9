' Research information states from None to Results, with Disabled set apart at 10.
Namespace Research
    Public Enum ResearchInformationLevelEnum
        None = 0
        NoResults = 1
        Loading = 2
        SongsOnly = 3
        Results = 4
        Disabled = 10
    End Enum
End Namespace
