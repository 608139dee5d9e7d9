' A plain container of auto-implemented, freely settable properties with no validation or logic,
' so any combination of values can be stored and their consistency is left to the reading code.
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6

Namespace MediaImportWizard
Public Class RemoteMediaImporterSettings
    Public Property Category As StationAttribute
    Public Property ItemType As MediaItemTypes
    Public Property MediaAllocationType As MediaIdAllocationEnum
    ''' <summary>
    ''' No initial values are given, so the Integer properties start at 0 and the Boolean ones at
    ''' False until assigned.
    ''' </summary>
    Public Property MediaIdOffset As Integer
    Public Property SanitiseTitleArtistChevrons As Boolean
    Public Property SchedulingInhibited As Boolean
    Public Property SetCategory As Boolean
    Public Property SetItemType As Boolean
    Public Property SetSchedulingInhibited As Boolean
    Public Property StartMediaId As Integer
    Public Property UseMediaIdOffset As Boolean
    Public Property MaxPreviewItems As Integer
    ''' <summary>
    ''' Starts as Nothing when never assigned.
    ''' </summary>
    Public Property ListFileExtension As String
    Public Property CallbackId As Integer
    Public Property OverwriteMode As OverwriteModeEnum
    Public Property UpdateExistingMediaItemsMode As Boolean
End Class
End Namespace
