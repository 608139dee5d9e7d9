' Defines the parameter and result types used when importing media files and transport files into
' the database, plus the request and response shapes for a quick media search that are serialized
' with Newtonsoft.Json. Each of the two import parameter classes has a PrepareProgress method that
' fills the shared Progress object with one progress item per import stage. On a repeat call it
' resets the items it already holds instead of adding duplicates. Which stages appear depends on
' the database's media settings, whether the file is treated as XML, and the remote-preview
' setting.
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Transactions
Imports System.Collections.Generic
Imports System.Collections.Concurrent
Imports System.Windows.Controls
Imports Prism.Mvvm

Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadDatabaseCore6.Media
Imports GaldeLio.HardCoreClient6
Imports GaldeLio.Multimedia6
Imports GaldeLio.Directory6
Imports Text = GaldeLio.MyriadDatabaseCore6.My.Resources.TextResources

Partial Public Class MyriadMedia
    Implements GaldeLio.MyriadDatabaseCore6.Media.IMedia
    Implements ComponentModel.INotifyPropertyChanged

#Region " Import Related Definitions "

    Partial Public Class ImportMediaFileParams
        Inherits MyriadMedia.ImportItemBase

        ''' <summary>
        ''' Combinable bit values, several of which are aliases sharing one value: SimpleImport and
        ''' None are both 0, and ImportAudio and Default both equal ReadInformation (&amp;H4). A
        ''' flag test therefore cannot tell an alias from its original. For example, ReadInformation
        ''' Or AutoTop gives &amp;H104, which also reads as ImportAudio Or
        ''' SetItemStopTimeAutomatically.
        ''' </summary>
        <Flags>
        Public Enum ImportFlags
            SimpleImport = 0
            None = 0
            PreventCallbacks = &H4000
            DeleteOriginal = &H2
            ReadInformation = &H4
            SetFileAttrTemporary = &H40
            ForceAutoExtro = &H80
            AutoTop = &H100
            ''' <summary>
            ''' Same bit as AutoTop (&amp;H100), so setting either name sets both.
            ''' </summary>
            SetAudioOutcuesToTop = AutoTop
            ForceImportToMp3 = &H200
            SkipReadingExistingItemDetailsInfo = &H400
            ' Names the media editor's imports use.
            ImportAudio = ReadInformation
            ImportAutoTop = AutoTop
            DeleteFileAfterImport = DeleteOriginal
            ImportCheckWavePrecision = &H800
            ImportSetNeedsRefresh = &H1000
            ' The Schedule program's names: the default import, and the end set at the audio's top.
            [Default] = ReadInformation
            SetItemStopTimeAutomatically = AutoTop
        End Enum

        ''' <summary>
        ''' Defaults to ReadInformation, so the parameterless constructor produces an import that
        ''' reads information; New(flags) replaces this value entirely rather than adding to it.
        ''' </summary>
        Public Overridable Property Flags As ImportMediaFileParams.ImportFlags = ImportFlags.ReadInformation
        Public InformationFilename As String = ""
        Friend InfoFromAlternateFile As Boolean = False
        Public InhibitWriteToMediaFile As Boolean = False
        Public FallbackTitle As String = ""

        Public Sub New()
        End Sub
        ''' <summary>
        ''' Passing ImportFlags.None here clears the ReadInformation default, giving a simple
        ''' import.
        ''' </summary>
        Public Sub New(flags As ImportFlags)
            Me.Flags = flags
        End Sub

        ''' <summary>
        ''' Adds or resets the progress items for a media-file import. Items are created only when
        ''' their field is still Nothing, so calling this again for a second file reuses the same
        ''' items and sets caption, progress 0 and Indeterminate. The position of the scan step
        ''' depends on the processing setting: before the import item when media is processed during
        ''' import, after it otherwise.
        ''' </summary>
        Public Overrides Sub PrepareProgress(database As MyriadDatabase, importFileName As String)

            ' Or evaluates both null checks, which is harmless here. With no Progress object or no
            ' database, no item is created and every progress field keeps its current value.
            If Me.Progress Is Nothing Or database Is Nothing Then Return

            ' VB string comparison treats Nothing as equal to "", so a Nothing argument is
            ' replaced by an empty string. The later ext.ToLower call then has a non-null value to
            ' work on.
            If importFileName = "" Then
                importFileName = ""
            End If

            Dim ext As String = ""
            Dim filename As String = ""
            ' Any exception from the path helpers is swallowed and leaves ext or filename as "".
            ' An empty extension means the file is not counted as XML, and an empty filename shows
            ' a blank name in the import caption.
            Try
                ext = Path.GetExtension(importFileName)
            Catch ex As Exception

            End Try
            Try
                filename = Path.GetFileName(importFileName)
            Catch ex As Exception

            End Try

            ' In external playout mode every file is treated like XML, whatever its extension.
            ' Otherwise only an extension matching ".xml" case-insensitively counts, so "Show.XML"
            ' gives ".xml" and sets xmlFile.
            Dim xmlFile As Boolean = ((database.DatabaseSettings.Media.IsDatabasePlayoutModeExternal) OrElse (ext.ToLower.Equals(".xml")))

            ' only show the SCAN MEDIA FILE progress item if the database is configured to process files at this time,
            ' and if the media file is not an XML file (which we don't unpack)
            If (Not xmlFile AndAlso database.DatabaseSettings.Media.PermanentlyProcessMediaDuringImport) Then

                ' Same create-or-reset pattern as the other stages: a new item is appended to
                ' Progress, while an existing one keeps its place in the list and has only its
                ' caption, progress and success reset.
                If ScanFileProgress Is Nothing Then

                    ScanFileProgress = New ProgressItem(My.Resources.DatabaseResources.ScanningMediaFileText)
                    Progress.AddAction(ScanFileProgress)

                Else

                    ScanFileProgress.Caption = My.Resources.DatabaseResources.ScanningMediaFileText
                    ScanFileProgress.Progress = 0
                    ScanFileProgress.Success = ProgressItem.SuccessEnum.Indeterminate

                End If

            End If

            ' IMPORT progress item.
            If Me.Progress.MultiLine Then

                ' In multi-line mode the import step gets its own item, captioned with the file
                ' name via the ImportingValueText format.
                If ImportFileProgress Is Nothing Then

                    ImportFileProgress = New ProgressItem(String.Format(My.Resources.DatabaseResources.ImportingValueText, filename))
                    Me.Progress.AddAction(ImportFileProgress)

                Else

                    ImportFileProgress.Caption = String.Format(My.Resources.DatabaseResources.ImportingValueText, filename)
                    ImportFileProgress.Progress = 0
                    ImportFileProgress.Success = ProgressItem.SuccessEnum.Indeterminate

                End If

            Else

                ' In single-line mode no dedicated import item is appended once the action list
                ' already has entries. ImportFileProgress then adopts whatever action is last. For
                ' a non-XML file with processing during import switched on, that is the scan item
                ' just added above, so both fields refer to the same item.
                If ImportFileProgress Is Nothing Then

                    ' A caption item is added only when ModGeneral.HasItems reports the action
                    ' list has none, so LastOrDefault below then returns that new item.
                    If Not ModGeneral.HasItems(Me.Progress.Actions) Then
                        Me.Progress.AddAction(New ProgressItem(String.Format(My.Resources.DatabaseResources.ImportingValueText, filename)))
                    End If

                    ' LastOrDefault returns Nothing on an empty list. ImportFileProgress can only
                    ' be Nothing afterwards if Actions was empty and the add above did not take
                    ' effect.
                    ImportFileProgress = Me.Progress.Actions.LastOrDefault

                End If

            End If

            ' Every stage from here on is skipped for XML files and in external playout mode, so
            ' those imports show at most the import item.
            If Not xmlFile Then ' these only apply to real media, transports have their own similar ones
                ' ... only show the SCAN MEDIA FILE progress item here if the database is configured NOT to process media during import
                If (database.DatabaseSettings.Media.PermanentlyProcessMediaDuringImport = False) Then

                    ' The mirror of the earlier scan block: exactly one of the two blocks can run
                    ' for a given setting, so the scan item is never added twice in one call.
                    If ScanFileProgress Is Nothing Then

                        ScanFileProgress = New ProgressItem(My.Resources.DatabaseResources.ScanningMediaFileText)
                        Progress.AddAction(ScanFileProgress)

                    Else

                        ScanFileProgress.Caption = My.Resources.DatabaseResources.ScanningMediaFileText
                        ScanFileProgress.Progress = 0
                        ScanFileProgress.Success = ProgressItem.SuccessEnum.Indeterminate

                    End If

                End If

                ' POST-IMPORT ACTIONS progress item
                If PostImportActionsProgress Is Nothing Then

                    PostImportActionsProgress = New ProgressItem(My.Resources.DatabaseResources.PostImportActionsText)
                    Progress.AddAction(PostImportActionsProgress)

                Else

                    PostImportActionsProgress.Caption = My.Resources.DatabaseResources.PostImportActionsText
                    PostImportActionsProgress.Progress = 0
                    PostImportActionsProgress.Success = ProgressItem.SuccessEnum.Indeterminate

                End If

                ' PEAK FILE progress item
                If database.DatabaseSettings.Media.PeakFilesEnabled And database.DatabaseSettings.Media.PeakFilesCreateOnImport Then

                    If CreatePeakFileProgress Is Nothing Then

                        CreatePeakFileProgress = New ProgressItem(My.Resources.DatabaseResources.CreatingWaveformText)
                        Me.Progress.AddAction(CreatePeakFileProgress)

                    Else

                        CreatePeakFileProgress.Caption = My.Resources.DatabaseResources.CreatingWaveformText
                        CreatePeakFileProgress.Progress = 0
                        CreatePeakFileProgress.Success = ProgressItem.SuccessEnum.Indeterminate

                    End If

                End If

                ' The remote-preview item depends on Settings.ForceGenerateRemotePreviews rather
                ' than on the database's media settings, and appears only for non-XML files.
                If Settings.ForceGenerateRemotePreviews Then
                    If GenerateRemotePreviewsProgress Is Nothing Then

                        GenerateRemotePreviewsProgress = New ProgressItem(My.Resources.DatabaseResources.CreatingRemotePreviewsText)
                        Me.Progress.AddAction(GenerateRemotePreviewsProgress)

                    Else

                        GenerateRemotePreviewsProgress.Caption = My.Resources.DatabaseResources.CreatingRemotePreviewsText
                        GenerateRemotePreviewsProgress.Progress = 0
                        GenerateRemotePreviewsProgress.Success = ProgressItem.SuccessEnum.Indeterminate

                    End If

                End If

            End If

        End Sub

        ''' <summary>
        ''' Signature for a handler that receives the engine's MediaItem;
        ''' MediaWriteValidationDelegate stays Nothing unless a caller assigns one.
        ''' </summary>
        Public Delegate Sub MediaWriteValidation(ByVal item As MyriadMediaEngineCore6.MediaItem)
        Public Property MediaWriteValidationDelegate As MediaWriteValidation

        Friend Property ExtroIsSetToLength As Boolean

    End Class ' ImportMediaFileParams

    ''' <summary>
    ''' Value type carrying one import outcome. A default instance has Success False and both
    ''' FailureReason and MediaItem Nothing.
    ''' </summary>
    Public Structure ImportMediaFileResult
        Public Success As Boolean
        Public FailureReason As String

        Public MediaItem As MediaItem

        ''' <summary>
        ''' This overload leaves MediaItem as Nothing, so failure results built with it carry no
        ''' item.
        ''' </summary>
        Public Sub New(success As Boolean, failReason As String)
            Me.Success = success
            Me.FailureReason = failReason
        End Sub
        Public Sub New(success As Boolean, failReason As String, item As MediaItem)
            Me.Success = success
            Me.MediaItem = item
            Me.FailureReason = failReason
        End Sub

        ''' <summary>
        ''' On failure the reason is inserted into the Failed0Text format; a Nothing reason formats
        ''' as an empty string.
        ''' </summary>
        Public Overrides Function ToString() As String
            If Me.Success Then
                Return Localisation.My.Resources.GeneralResources.SuccessText
            Else
                Return String.Format(My.Resources.DatabaseResources.Failed0Text, Me.FailureReason)
            End If
        End Function
    End Structure

    ''' <summary>
    ''' Parameters for importing a transport file. Its flag enum is a smaller set that keeps the
    ''' same bit values as the media flags for shared names, e.g. DeleteOriginal &amp;H2 and AutoTop
    ''' &amp;H100. It has no XML or external-mode test, so all its fixed stages always appear.
    ''' </summary>
    Public Class ImportTransportFileParams
        Inherits MyriadMedia.ImportItemBase
        <Flags>
        Public Enum ImportFlags
            StraightImport = 0
            None = StraightImport
            PreventCallbacks = &H4000
            DeleteOriginal = &H2
            SetFileAttrTemporary = &H40
            AutoTop = &H100
            ImportSetNeedsRefresh = &H1000
        End Enum

        ''' <summary>
        ''' Defaults to StraightImport (0), meaning no flags are set unless the constructor supplies
        ''' them.
        ''' </summary>
        Public Overridable Property Flags As ImportFlags = ImportFlags.StraightImport

        Public Sub New()
        End Sub
        Public Sub New(flags As ImportFlags)
            Me.Flags = flags
        End Sub

        ''' <summary>
        ''' Builds the transport import stages in a fixed order: check/unpack, optional scan,
        ''' import, post-import, optional peak file, tidying up. Like the media version, it resets
        ''' existing items rather than appending duplicates on a second call.
        ''' </summary>
        Public Overrides Sub PrepareProgress(database As MyriadDatabase, importFileName As String)

            If Me.Progress Is Nothing Or database Is Nothing Then Return

            ' Converts a Nothing name to "" by VB string equality before Path.GetFileName is used
            ' for the captions. Here GetFileName is called without a Try, unlike the media
            ' version.
            If importFileName = "" Then
                importFileName = ""
            End If

            ' the SCAN MEDIA FILE progress item in case of EXTRACT/REPACK TRANSPORT
            ' refers to *A MEDIA FILE WITHIN THE TRANSPORT FILE*, not the transport file itself.

            ' v3.2 support: check unpack transport file
            If Me.CheckUnpackTransportFileProgress Is Nothing Then

                Me.CheckUnpackTransportFileProgress = New ProgressItem(My.Resources.DatabaseResources.CheckingUnpackingTransportFileText)
                Me.Progress.AddAction(Me.CheckUnpackTransportFileProgress)

            Else

                Me.CheckUnpackTransportFileProgress.Caption = My.Resources.DatabaseResources.CheckingUnpackingTransportFileText
                Me.CheckUnpackTransportFileProgress.Progress = 0
                Me.CheckUnpackTransportFileProgress.Success = ProgressItem.SuccessEnum.Indeterminate

            End If

            ' ... only show the SCAN MEDIA FILE progress item if the database is set to process media during import
            If database.DatabaseSettings.Media.PermanentlyProcessMediaDuringImport Then

                ' Unlike the media version, the scan item is shown only when media is processed
                ' during import; there is no alternative position for it.
                If ScanFileProgress Is Nothing Then

                    ScanFileProgress = New ProgressItem(My.Resources.DatabaseResources.ScanningMediaFileText)
                    Progress.AddAction(ScanFileProgress)

                Else

                    ScanFileProgress.Caption = My.Resources.DatabaseResources.ScanningMediaFileText
                    ScanFileProgress.Progress = 0
                    ScanFileProgress.Success = ProgressItem.SuccessEnum.Indeterminate

                End If

            End If

            ' IMPORT progress item
            If Me.ImportFileProgress Is Nothing Then

                ' The caption uses only the file-name part of the path; an empty name leaves the
                ' placeholder blank.
                Me.ImportFileProgress = New ProgressItem(String.Format(My.Resources.DatabaseResources.ImportingValueText, Path.GetFileName(importFileName)))
                Me.Progress.AddAction(Me.ImportFileProgress)

            Else

                Me.ImportFileProgress.Caption = String.Format(My.Resources.DatabaseResources.ImportingValueText, Path.GetFileName(importFileName))
                Me.ImportFileProgress.Progress = 0
                Me.ImportFileProgress.Success = ProgressItem.SuccessEnum.Indeterminate

            End If

            ' POST-IMPORT ACTIONS progress item.
            If Me.PostImportActionsProgress Is Nothing Then

                Me.PostImportActionsProgress = New ProgressItem(My.Resources.DatabaseResources.PostImportActionsText)
                Me.Progress.AddAction(Me.PostImportActionsProgress)

            Else

                Me.PostImportActionsProgress.Caption = My.Resources.DatabaseResources.PostImportActionsText
                Me.PostImportActionsProgress.Progress = 0
                Me.PostImportActionsProgress.Success = ProgressItem.SuccessEnum.Indeterminate

            End If

            ' PEAK FILE progress item
            If database.DatabaseSettings.Media.PeakFilesEnabled And database.DatabaseSettings.Media.PeakFilesCreateOnImport Then

                ' Requires both peak-file settings, as in the media version.
                If Me.CreatePeakFileProgress Is Nothing Then

                    Me.CreatePeakFileProgress = New ProgressItem(My.Resources.DatabaseResources.CreatingWaveformText)
                    Me.Progress.AddAction(Me.CreatePeakFileProgress)

                Else

                    Me.CreatePeakFileProgress.Caption = My.Resources.DatabaseResources.CreatingWaveformText
                    Me.CreatePeakFileProgress.Progress = 0
                    Me.CreatePeakFileProgress.Success = ProgressItem.SuccessEnum.Indeterminate

                End If

            End If

            ' TIDYING UP progress item
            If Me.TidyingUpProgress Is Nothing Then

                ' The tidying-up item is always last in the list when it is first created here,
                ' because it is the final AddAction call.
                Me.TidyingUpProgress = New ProgressItem(Localisation.My.Resources.GeneralResources.TidyingUpText)
                Me.Progress.AddAction(Me.TidyingUpProgress)

            Else

                Me.TidyingUpProgress.Caption = Localisation.My.Resources.GeneralResources.TidyingUpText
                Me.TidyingUpProgress.Progress = 0
                Me.TidyingUpProgress.Success = ProgressItem.SuccessEnum.Indeterminate

            End If


        End Sub

        ''' <summary>
        ''' Progress items specific to transport imports; both are created by PrepareProgress and
        ''' then reused on later calls.
        ''' </summary>
        Friend CheckUnpackTransportFileProgress As ProgressItem = Nothing
        Friend TidyingUpProgress As ProgressItem = Nothing


    End Class ' ImportTransportFileParams

    Public Class PoolSearchParams
    End Class

#End Region

    ''' <summary>
    ''' Request shape for a quick media search. Free-text and separate title, artist and album
    ''' fields can be supplied, plus type, attribute and schedulability filters and paging.
    ''' Properties that are never set stay Nothing (or Any for the mode).
    ''' </summary>
    Public Class QuickSearchMediaParams
        Public Class QuickSearchMediaItemAttribute
            ''' <summary>
            ''' JSON names and Order fix the output as Type, Number, Name in that sequence,
            ''' independent of the property names.
            ''' </summary>
            <Newtonsoft.Json.JsonProperty(Order:=0, PropertyName:="Type")>
            <Newtonsoft.Json.JsonConverter(GetType(EnumNameJsonConverter))>
            Public Property AttributeType As AttributeTypeInfo.AttributesTypeEnum
            <Newtonsoft.Json.JsonProperty(Order:=1, PropertyName:="Number")>
            Public Property AttributeNumber As Integer
            <Newtonsoft.Json.JsonProperty(Order:=2, PropertyName:="Name")>
            Public Property AttributeName As String
        End Class

        ''' <summary>
        ''' Any is the first member and so the value 0; a params object whose mode is never set uses
        ''' Any.
        ''' </summary>
        Public Enum MustHaveAttributeModeEnum
            ''' <summary>
            ''' The search parameters attributes are OR'ed together
            ''' </summary>
            Any

            ''' <summary>
            ''' The search parameters attributes are AND'ed together
            ''' </summary>
            All
        End Enum

        ' accommodate two variants: separate fields for title, artist and album, and condensed fields for title and artist combined.
        Public Property SearchText As String
        Public Property ItemTitle As String
        Public Property ArtistName As String
        Public Property AlbumTitle As String

        <Newtonsoft.Json.JsonConverter(GetType(EnumNameJsonConverter))>
        Public Property ItemType As MediaItemTypes?

        ''' <summary>
        ''' StringEnumConverter writes the mode as its name, "Any" or "All", instead of 0 or 1.
        ''' </summary>
        <Newtonsoft.Json.JsonConverter(GetType(Newtonsoft.Json.Converters.StringEnumConverter))>
        Public Property MustHaveAttributeMode As MustHaveAttributeModeEnum

        ''' <summary>
        ''' Both lists default to Nothing, so a request without attribute filters can omit them.
        ''' </summary>
        Public Property MustHaveAttributes As List(Of QuickSearchMediaItemAttribute)
        Public Property MustNotHaveAttributes As List(Of QuickSearchMediaItemAttribute)

        Public Property IncludeNonSchedulableItems As Boolean

        ''' <summary>
        ''' Filter out all items that cannot be scheduled at the date/time specified
        ''' </summary>
        Public Property SchedulableAtDateTimeUtc As Date?

#Region " pagination related "
        ''' <summary>
        ''' Nullable, so a request can leave either paging value unset rather than sending 0.
        ''' </summary>
        Public Property OffSet As Integer?
        Public Property Limit As Integer?
#End Region


    End Class

    ''' <summary>
    ''' One search hit. Include forces MediaId, Guid, ItemType, Duration and LastModifiedDateTimeUtc
    ''' into the JSON even at default values, e.g. a zero Duration is still written. Ignore drops
    ''' the string, list and nullable fields when they are Nothing.
    ''' </summary>
    Public Class QuickSearchMediaResultItem


        <Newtonsoft.Json.JsonProperty(DefaultValueHandling:=Newtonsoft.Json.DefaultValueHandling.Include)>
        Public Property MediaId As Integer
        <Newtonsoft.Json.JsonProperty(DefaultValueHandling:=Newtonsoft.Json.DefaultValueHandling.Include)>
        Public Property Guid As Guid

        <Newtonsoft.Json.JsonProperty(DefaultValueHandling:=Newtonsoft.Json.DefaultValueHandling.Ignore)>
        Public Property ExternalReference As String

        <Newtonsoft.Json.JsonProperty(DefaultValueHandling:=Newtonsoft.Json.DefaultValueHandling.Include)>
        <Newtonsoft.Json.JsonConverter(GetType(EnumNameJsonConverter))>
        Public Property ItemType As MyriadItemTypes

        <Newtonsoft.Json.JsonProperty(DefaultValueHandling:=Newtonsoft.Json.DefaultValueHandling.Ignore)>
        Public Property ItemTitle As String


        <Newtonsoft.Json.JsonProperty(DefaultValueHandling:=Newtonsoft.Json.DefaultValueHandling.Ignore)>
        Public Property Artists As List(Of String)

        <Newtonsoft.Json.JsonProperty(DefaultValueHandling:=Newtonsoft.Json.DefaultValueHandling.Ignore)>
        Public Property AlbumTitle As String

        <Newtonsoft.Json.JsonProperty(DefaultValueHandling:=Newtonsoft.Json.DefaultValueHandling.Ignore)>
        Public Property FirstCategoryName As String

        <Newtonsoft.Json.JsonProperty(DefaultValueHandling:=Newtonsoft.Json.DefaultValueHandling.Ignore)>
        Public Property FirstReleaseYear As Integer?


        <Newtonsoft.Json.JsonProperty(DefaultValueHandling:=Newtonsoft.Json.DefaultValueHandling.Include)>
        Public Property Duration As TimeSpan

        <Newtonsoft.Json.JsonProperty(DefaultValueHandling:=Newtonsoft.Json.DefaultValueHandling.Include)>
        Public Property LastModifiedDateTimeUtc As Date

    End Class

    Partial Public Class QuickSearchResults
        Inherits ResultBase

        ''' <summary>
        ''' The items of one results page; Offset, Limit and HasMore describe where that page sits.
        ''' </summary>
        Public Property Results As List(Of QuickSearchMediaResultItem)

        ''' <summary>
        ''' The 0-based results 'page' represented by this result object
        ''' </summary>
        Public Property Offset As Integer?

        ''' <summary>
        ''' The number of items that appear in the results 'page'.
        ''' </summary>
        Public Property Limit As Integer?

        ''' <summary>
        ''' Populated if more results not presented by this results 'page'
        ''' </summary>
        Public Property HasMore As Boolean?

    End Class


End Class
