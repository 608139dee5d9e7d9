Namespace Research
''' <summary>
''' Event parameters returned for the success of a research operation.
''' </summary>
''' <remarks></remarks>
Public Class MediaItemResearchChangedEventArgs
    Inherits EventArgs
    ''' <summary>
    ''' The research whose results changed. The two flags below say whether only play counts or only
    ''' votes caused the change.
    ''' </summary>
    Public Research As MediaItemResearch

    ''' <summary>
    ''' Determines if the research was triggered by the fact of an
    ''' update of the number of plays of an item and is only for
    ''' the purposes of updating the GUI.
    ''' </summary>
    ''' <remarks></remarks>
    Public OnlyNumberPlaysUpdated As Boolean

    ''' <summary>
    ''' Determines if the research was triggered by the fact of an
    ''' update of the number of votes of an item and is only for
    ''' the purposes of updating the GUI.
    ''' </summary>
    ''' <remarks></remarks>
    Public OnlyVotesUpdated As Boolean
End Class
End Namespace
