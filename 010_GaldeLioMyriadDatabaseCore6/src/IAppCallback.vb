Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPublicData.Core

''' <summary>
''' Calls the database layer makes back into the host application, for progress bars, quick play and
''' cue, imports, view tiles, editing, library browsing and opening report items.
''' </summary>
Public Interface IAppCallback
#Region "DockedProgressBar"
    ''' <summary>
    ''' MultiLine is the only named style, and it starts at 1. An unset value of 0 matches no
    ''' member.
    ''' </summary>
    Enum RequestProgressBarStyleEnum
        MultiLine = 1
        ' A single-line bar.
        Standard = 0
        ShowCancelButton = 2
        ' Names the media views use for a single-line bar.
        IndeterminateStriped = Standard
        Marquee = Standard
        _Standard = Standard
        Embedded = Standard
        ProgressBar = Standard
        Indeterminate = Standard
        ShowNumbers = 4
    End Enum

    ''' <summary>
    ''' The ProgressClass returned here is the one to pass back to DisplayDockedProgressBar and
    ''' ReleaseDockedProgressBar.
    ''' </summary>
    Function RequestDockedProgressBar(sender As Object, style As RequestProgressBarStyleEnum) As ProgressClass
    Sub DisplayDockedProgressBar(sender As Object, progress As ProgressClass)
    Sub ReleaseDockedProgressBar(sender As Object, progress As ProgressClass)
#End Region

#Region "Media Library QuickPlay"
    ''' <summary>
    ''' Return media engine instance for the specified station.
    ''' </summary>
    ''' <param name="stationId"></param>
    Function GetMediaEngine(stationId As Integer) As MediaEngine

    ''' <summary>
    ''' Finds where a media item's file is before a player opens it.
    ''' </summary>
    Function ResolveMediaLocationAsync(sender As MediaPlayerBase, item As MediaItem) As Task

    ''' <summary>
    ''' Raise media library quick play method for the app.
    ''' </summary>
    ''' <returns>Returns MediaId or zero if play failed to start</returns>
    Function QuickPlayMediaItemAsync(sender As Object, params As QuickPlayParams, silentMode As Boolean) As Task(Of Integer)

    ''' <summary>
    ''' Raise media library quick cue method for the app.
    ''' </summary>
    ''' <returns>Returns MediaId or zero if play failed to start</returns>
    Function QuickCueMediaItemAsync(sender As Object, params As QuickPlayParams, silentMode As Boolean) As Task(Of Integer)

    Function ImportFilesAsync(e As IViewTileEditable.ImportFilesEventArgs, overwriteExisting As Boolean) As Task(Of Boolean)

    ''' <summary>
    ''' Called to setup a media library view tile so it can call back.
    ''' </summary>
    ''' <param name="newTile"></param>
    ''' <param name="databaseBase"></param>
    Sub SetupViewTile(newTile As IViewTile, databaseBase As MyriadDatabaseBase, stationId As Integer)

    ''' <summary>
    ''' Called when a media library view tile is closing so that it can
    ''' clear any global collections etc.
    ''' </summary>
    ''' <param name="viewTile"></param>
    Sub TeardownViewTile(viewTile As IViewTile)

    ''' <summary>
    ''' Called when an editing of a view tile is requested
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="editArgs"></param>
    Sub EditItem(sender As Object, editArgs As IViewTileEditable.EditItemEventArgs)

    ''' <summary>
    ''' Allow an item from the library to be selected. Return a mediaId or zero if no item selected
    ''' </summary>
    ''' <param name="params"></param>
    ''' <returns></returns>
    Function BrowseForLibraryItemAsync(parentElement As FrameworkElement, databaseBasic As MyriadDatabaseBase, currentUser As MyriadUser, mediaEngine As MediaEngine, params As MediaLibrary.BrowseForLibraryItemParams) As Task(Of MediaItem)

    Class OpenReportItemEventArgs
        Inherits EventArgs
        Public ReportOrigin As Reports.ReportBase 'Can be used by caller's method to scope how item is actioned
        Public Item As Reports.ReportItem
        ''' <summary>Set by the handler that opened a window for the item.</summary>
        Public Handled As Boolean
        ''' <summary>The item, under the name the Schedule program's handler reads.</summary>
        Public ReadOnly Property ReportItem As Object
            Get
                Return Item
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Report items are opened through this delegate, which the host exposes as a read-only
    ''' property.
    ''' </summary>
    Delegate Sub OpenReportItemMethod(sender As Object, e As OpenReportItemEventArgs)
    ReadOnly Property OpenReportItemDelegate As OpenReportItemMethod
#End Region

End Interface
