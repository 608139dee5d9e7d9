' Holds the options and progress objects that the media importer exposes for data binding, raising
' a property-change notification only when a setter actually changes a value. A nested table maps
' lowercase header aliases to media item field ids, so a source column can be matched to a field
' by name. Several setters also change other state: the allocation mode resets the offset and
' overwrite options, the normalisation mode swaps between two default target levels, and the
' item-type and category options push their values onto every item in the import list or revert
' them. RunImportAsync wraps the internal import with status changes, turns any exception into a
' failed result, and always resets the total progress display afterwards.
Imports System.ComponentModel
Imports System.IO
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.Multimedia6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6

Namespace MediaImportWizard
Partial Public Class MediaImporter
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Carries a list of import items to event handlers; the constructor stores the reference it is
    ''' given, so a handler works on the same list object the sender holds, not a copy.
    ''' </summary>
    Public Class MediaImportItemEventArgs
        Inherits EventArgs

        Public ReadOnly Property Items As List(Of MediaImportItem)

        Public Sub New(importItems As List(Of MediaImportItem))
            _Items = importItems
        End Sub
    End Class

    ''' <summary>
    ''' Alias table: each FieldDef pairs one field id with any number of alternative names. Every
    ''' literal is either written in lowercase or lowered with ToLower, so the table holds only
    ''' lowercase names; keep new aliases lowercase to match the rest of the table.
    ''' </summary>
    Public Class MediaItemFieldDefs

        Public ReadOnly Property Fields As List(Of FieldDef)
        Public Sub New()
            _Fields = New List(Of FieldDef)

            With _Fields
                ' Some aliases contain spaces ("item title", "song title"), so header text with
                ' spaces can match without being collapsed; "SongTitle".ToLower gives "songtitle".
                .Add(New FieldDef(MediaImportSourceSettings.MediaItemFieldId.TitleId, "title", "itemtitle", "item title", "song title", "SongTitle".ToLower))
                .Add(New FieldDef(MediaImportSourceSettings.MediaItemFieldId.AllArtistsId, "allartists", "allartistnames", "artistnames", "artists"))
                .Add(New FieldDef(MediaImportSourceSettings.MediaItemFieldId.ArtistName1Id, "ArtistName".ToLower, "artist", "artistid", "artist1", "artist1name", "artist1", "agency"))
                .Add(New FieldDef(MediaImportSourceSettings.MediaItemFieldId.ArtistName2Id, "Artist2".ToLower, "artist2name"))
                .Add(New FieldDef(MediaImportSourceSettings.MediaItemFieldId.ArtistName3Id, "Artist3".ToLower, "artist3name"))
                .Add(New FieldDef(MediaImportSourceSettings.MediaItemFieldId.ArtistName4Id, "artist4", "artist4name"))
                .Add(New FieldDef(MediaImportSourceSettings.MediaItemFieldId.ArtistName5Id, "artist5", "artist5name"))
                ' "version" maps to the description field, so a column headed "Version" ends up in
                ' the description.
                .Add(New FieldDef(MediaImportSourceSettings.MediaItemFieldId.DescriptionId, "description", "desc", "version"))
                .Add(New FieldDef(MediaImportSourceSettings.MediaItemFieldId.AlbumId, "album", "AlbumTitle".ToLower))
                ' A column headed just "id" maps to the media id, and so do "cart" and "cut".
                .Add(New FieldDef(MediaImportSourceSettings.MediaItemFieldId.MediaIdId, "mediaid", "cartnumber", "cart", "cutid", "cut", "id"))
                ' Both the plain and the "ms"-suffixed names map to the same field here (for
                ' example "starttime" and "starttimems"), so the alias itself does not select a
                ' time unit in this table.
                .Add(New FieldDef(MediaImportSourceSettings.MediaItemFieldId.OverallStartId, "overallstart", "mediastart", "audiostart", "starttime", "trimstart", "audiostartms", "starttimems", "trimstartms"))
                .Add(New FieldDef(MediaImportSourceSettings.MediaItemFieldId.OverallEndId, "overallend", "mediaend", "audioend", "endtime", "trimend", "audioendms", "endtimems", "trimendms"))
                .Add(New FieldDef(MediaImportSourceSettings.MediaItemFieldId.IntroStartId, "introstart", "starttalk", "intro1", "i1", "introstartms", "starttalkms", "intro1ms", "i1ms"))
                ' A bare "intro" maps to the intro end, not the intro start; "i1" is the start and
                ' "i3" is the end.
                .Add(New FieldDef(MediaImportSourceSettings.MediaItemFieldId.IntroEndId, "introend", "endtalk", "intro3", "i3", "intro", "introendms", "endtalkms", "intro3ms", "i3ms", "introms"))
                .Add(New FieldDef(MediaImportSourceSettings.MediaItemFieldId.HookStartId, "hookstart", "hook start", "hookstartms", "hook start ms"))
                .Add(New FieldDef(MediaImportSourceSettings.MediaItemFieldId.HookEndId, "hookend", "hookendms"))
                ' "runtime" and the very generic "time" both map to the extro field.
                .Add(New FieldDef(MediaImportSourceSettings.MediaItemFieldId.ExtroId, "extro", "seguestart", "runtime", "time", "extroms", "seguestartms", "runtimems", "timems"))
                .Add(New FieldDef(MediaImportSourceSettings.MediaItemFieldId.EndTypeId, "endtype", "ending", "audioending", "ed"))
                .Add(New FieldDef(MediaImportSourceSettings.MediaItemFieldId.FileNameId, "filename", "file", "songid"))
                ' "content" and "itemtype" map to the item type, while a bare "type" maps to the
                ' first palette attribute further down, so the two must not be confused when
                ' adding aliases.
                .Add(New FieldDef(MediaImportSourceSettings.MediaItemFieldId.ItemTypeId, "content", "ItemType".ToLower, "item type"))
                .Add(New FieldDef(MediaImportSourceSettings.MediaItemFieldId.ExternalReferenceId, "externalref", "externalreference", "ExtRef".ToLower, "reference"))
                .Add(New FieldDef(MediaImportSourceSettings.MediaItemFieldId.SourceReferenceId, "sourceref", "sourcereference"))
                .Add(New FieldDef(MediaImportSourceSettings.MediaItemFieldId.CustomFieldId, "customField".ToLower))
                .Add(New FieldDef(MediaImportSourceSettings.MediaItemFieldId.StartDateId, "startdate"))
                .Add(New FieldDef(MediaImportSourceSettings.MediaItemFieldId.EndDateId, "enddate"))
                .Add(New FieldDef(MediaImportSourceSettings.MediaItemFieldId.DeleteAfterDateId, "deletedate"))
                .Add(New FieldDef(MediaImportSourceSettings.MediaItemFieldId.DisplayAsId, "DisplayAs".ToLower))
                .Add(New FieldDef(MediaImportSourceSettings.MediaItemFieldId.DisplayById, "DisplayBy".ToLower))
                .Add(New FieldDef(MediaImportSourceSettings.MediaItemFieldId.Image1FilenameId, "image1", "imagefile", "image", "imagefilename"))
                .Add(New FieldDef(MediaImportSourceSettings.MediaItemFieldId.IsSweeperId, "issweeper", "sweeper", "sweep", "swept"))
                .Add(New FieldDef(MediaImportSourceSettings.MediaItemFieldId.Notes1Id, "note", "notes", "notes1"))
                .Add(New FieldDef(MediaImportSourceSettings.MediaItemFieldId.MusicBrainzIdId, "MusicBrainzId".ToLower, "mbid"))
                .Add(New FieldDef(MediaImportSourceSettings.MediaItemFieldId.ComposersId, "composer", "Composers".ToLower, "composer(s)"))
                .Add(New FieldDef(MediaImportSourceSettings.MediaItemFieldId.ISRCId, "ISRC".ToLower))
                .Add(New FieldDef(MediaImportSourceSettings.MediaItemFieldId.LicenseOrganisationId, "License".ToLower, "licenseorg"))
                .Add(New FieldDef(MediaImportSourceSettings.MediaItemFieldId.LyricistsId, "lyricist", "lyricists", "writer", "writers", "writer(s)"))
                .Add(New FieldDef(MediaImportSourceSettings.MediaItemFieldId.PerformersId, "performer", "performers", "performer(s)"))
                .Add(New FieldDef(MediaImportSourceSettings.MediaItemFieldId.PromotersId, "promoter", "promoters", "promoter(s)"))
                .Add(New FieldDef(MediaImportSourceSettings.MediaItemFieldId.PRSTunecodeId, "PRSTunecode".ToLower, "prs"))
                .Add(New FieldDef(MediaImportSourceSettings.MediaItemFieldId.PublishersId, "publisher", "Publishers".ToLower, "publisher(s)"))
                .Add(New FieldDef(MediaImportSourceSettings.MediaItemFieldId.RecordingNumberId, "recordno", "recordingno", "recordnumber", "RecordingNumber".ToLower))
                .Add(New FieldDef(MediaImportSourceSettings.MediaItemFieldId.RecordLabelId, "recordlabel", "Label".ToLower))
                .Add(New FieldDef(MediaImportSourceSettings.MediaItemFieldId.CopyrightStatementTitleId, "copyrighttitle"))
                .Add(New FieldDef(MediaImportSourceSettings.MediaItemFieldId.CopyrightStatement1Id, "copyright1"))
                .Add(New FieldDef(MediaImportSourceSettings.MediaItemFieldId.CopyrightStatement2Id, "copyright2"))
                .Add(New FieldDef(MediaImportSourceSettings.MediaItemFieldId.CopyrightStatement3Id, "copyright3"))
                .Add(New FieldDef(MediaImportSourceSettings.MediaItemFieldId.CopyrightStatement4Id, "copyright4"))
                .Add(New FieldDef(MediaImportSourceSettings.MediaItemFieldId.ReleaseYearId, "year", "firstreleaseyear", "TrackReleaseYear".ToLower))
                .Add(New FieldDef(MediaImportSourceSettings.MediaItemFieldId.TimingsAreRelativeId, "timingsarerelative", "relativetimings", "relativetimes"))

                ' "genre", "category" and "category1" all map to the primary category; only
                ' "category2" and "secondarycategory" reach the secondary one.
                .Add(New FieldDef(MediaImportSourceSettings.MediaItemFieldId.CategoryId, "genre", "itemgenre", "category", "itemcategory", "cat", "ct", "category1"))
                .Add(New FieldDef(MediaImportSourceSettings.MediaItemFieldId.Category2Id, "category2", "secondarycategory"))

                ' The palette attributes each have one short alias ("type", "gender", "era", and
                ' so on), so a header must match that word exactly to be mapped.
                .Add(New FieldDef(MediaImportSourceSettings.MediaItemFieldId.attributepalette1TypeId, "type"))
                .Add(New FieldDef(MediaImportSourceSettings.MediaItemFieldId.attributepalette1GenderId, "gender"))
                .Add(New FieldDef(MediaImportSourceSettings.MediaItemFieldId.attributepalette1EraId, "era"))
                .Add(New FieldDef(MediaImportSourceSettings.MediaItemFieldId.attributepalette1EnergyId, "energy"))
                .Add(New FieldDef(MediaImportSourceSettings.MediaItemFieldId.attributepalette1TempoId, "tempo"))
                .Add(New FieldDef(MediaImportSourceSettings.MediaItemFieldId.attributepalette1TextureId, "texture"))
                .Add(New FieldDef(MediaImportSourceSettings.MediaItemFieldId.attributepalette1MoodId, "mood"))
                .Add(New FieldDef(MediaImportSourceSettings.MediaItemFieldId.attributepalette1BurnoutId, "burnout"))
                .Add(New FieldDef(MediaImportSourceSettings.MediaItemFieldId.tagsId, "tag", "tags"))
                .Add(New FieldDef(MediaImportSourceSettings.MediaItemFieldId.BounditemMediaIdId, "boundmediaid", "bounditemmediaid"))
                .Add(New FieldDef(MediaImportSourceSettings.MediaItemFieldId.BoundItemMediaPositionId, "boundmediaposition", "bounditemmediaposition"))

            End With

        End Sub
    End Class

    ''' <summary>
    ''' Each importer instance builds its own alias table when it is created, because the table is
    ''' filled in the MediaItemFieldDefs constructor.
    ''' </summary>
    Private _FieldDefs As New MediaItemFieldDefs

    ''' <summary>
    ''' Holds one category per item type. The Category setter only replaces entries that already
    ''' exist and never adds a key, so an item type with no entry is never recorded here.
    ''' </summary>
    Private ReadOnly _CategoryValueCache As Dictionary(Of MediaItemTypes, StationAttribute)

    ''' <summary>
    ''' Backing list for the items being imported; HasImportableFiles reads its Count, so it must be
    ''' assigned before that property is read.
    ''' </summary>
    Private _ImportItems As List(Of MediaImportItem)
    Private _PoolCheckExisting As Boolean
    ''' <summary>
    ''' Value-type setters compare with Equals and notify only on a real change, so setting the same
    ''' value again raises no PropertyChanged event.
    ''' </summary>
    Public Property PoolCheckExisting As Boolean
        Get
            Return _PoolCheckExisting
        End Get
        Set(value As Boolean)
            If _PoolCheckExisting.Equals(value) = False Then
                _PoolCheckExisting = value
                NotifyPropertyChanged("PoolCheckExisting")
            End If
        End Set
    End Property

    Private _MyriadDatabase As MyriadDatabase
    Public Property MyriadDatabase As MyriadDatabase
        Get
            Return _MyriadDatabase
        End Get
        Set(value As MyriadDatabase)
            ' Reference-type setters also treat a null current value as a change, so the first
            ' assignment always notifies, even when the value assigned is Nothing; after that, a
            ' value Equal to the current one is ignored.
            If _MyriadDatabase Is Nothing OrElse _MyriadDatabase.Equals(value) = False Then
                _MyriadDatabase = value
                NotifyPropertyChanged("MyriadDatabase")
            End If
        End Set
    End Property

    Private _CurrentUser As MyriadUser
    Public Property CurrentUser As MyriadUser
        Get
            Return _CurrentUser
        End Get
        Set(value As MyriadUser)
            If _CurrentUser Is Nothing OrElse _CurrentUser.Equals(value) = False Then
                _CurrentUser = value
                NotifyPropertyChanged("CurrentUser")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Asks the media table for its first available id and uses it as the starting id only when it
    ''' is positive; a result of zero or less leaves StartMediaId at its previous value.
    ''' </summary>
    Private Sub ReadStartMediaId()
        Dim firstAvailableId As Integer = Me.MyriadDatabase.Media.ReadFirstAvailableId(0, True)
        If firstAvailableId > 0 Then
            StartMediaId = firstAvailableId
        End If
    End Sub

    ''' <summary>
    ''' Gives both the read-files and summary progress objects the same parsing caption; both must
    ''' already be assigned, or this throws.
    ''' </summary>
    Private Sub SetParsingCaptions()
        ReadSourceFilesProgress.CurrentActionCaption = My.Resources.DatabaseResources.ParsingMediaEllipsisText
        CreateSummaryProgress.CurrentActionCaption = My.Resources.DatabaseResources.ParsingMediaEllipsisText
    End Sub


    Private _UpdateExistingMediaMode As Boolean
    Public Property UpdateExistingMediaMode As Boolean
        Get
            Return _UpdateExistingMediaMode
        End Get
        Set(value As Boolean)
            If _UpdateExistingMediaMode.Equals(value) = False Then
                _UpdateExistingMediaMode = value
                NotifyPropertyChanged("UpdateExistingMediaMode")
            End If
        End Set
    End Property

    Private _WriteUpdatedMetadataToFile As Boolean
    Public Property WriteUpdatedMetadataToFile As Boolean
        Get
            Return _WriteUpdatedMetadataToFile
        End Get
        Set(value As Boolean)
            If _WriteUpdatedMetadataToFile.Equals(value) = False Then
                _WriteUpdatedMetadataToFile = value
                NotifyPropertyChanged("WriteUpdatedMetadataToFile")
            End If
        End Set
    End Property

    Private _MediaAllocationType As MediaIdAllocationEnum
    Public Property MediaAllocationType As MediaIdAllocationEnum
        Get
            Return _MediaAllocationType
        End Get
        Set(value As MediaIdAllocationEnum)
            ' Compares the enum before anything else, so reselecting the current mode does not
            ' reset the dependent options below.
            If _MediaAllocationType.Equals(value) = False Then
                _MediaAllocationType = value
                NotifyPropertyChanged("MediaAllocationType")
                ' The dependent options are changed after MediaAllocationType is notified, so
                ' listeners see the new mode before the follow-on changes. StartFromSpecificId
                ' turns off the id offset, AutoFromItemType also sets the overwrite mode to None,
                ' and any other mode leaves both options as they were.
                Select Case _MediaAllocationType
                    Case MediaIdAllocationEnum.StartFromSpecificId
                        UseMediaIdOffset = False
                    Case MediaIdAllocationEnum.AutoFromItemType
                        UseMediaIdOffset = False
                        OverwriteMode = OverwriteModeEnum.None
                End Select

            End If
        End Set
    End Property

    Private _ConvertAudioType As ConvertAudioTypeEnum
    Public Property ConvertAudioType As ConvertAudioTypeEnum
        Get
            Return _ConvertAudioType
        End Get
        Set(value As ConvertAudioTypeEnum)
            If _ConvertAudioType.Equals(value) = False Then
                _ConvertAudioType = value
                NotifyPropertyChanged("ConvertAudioType")
            End If
        End Set
    End Property

    Private _AudioFormat As AudioFormat
    Public Property AudioFormat As AudioFormat
        Get
            Return _AudioFormat
        End Get
        Set(value As AudioFormat)
            ' Same null-or-different test as the other reference properties: a null current format
            ' counts as a change.
            If Me._AudioFormat Is Nothing OrElse Me._AudioFormat.Equals(value) = False Then
                Me._AudioFormat = value
                NotifyPropertyChanged("AudioFormat")
            End If
        End Set
    End Property

    Private _AutoExtro As Boolean
    Public Property AutoExtro As Boolean
        Get
            Return _AutoExtro
        End Get
        Set(value As Boolean)
            If _AutoExtro.Equals(value) = False Then
                _AutoExtro = value
                NotifyPropertyChanged("AutoExtro")
            End If
        End Set
    End Property

    Private _AutoTop As Boolean
    Public Property AutoTop As Boolean
        Get
            Return _AutoTop
        End Get
        Set(value As Boolean)
            If _AutoTop.Equals(value) = False Then
                _AutoTop = value
                NotifyPropertyChanged("AutoTop")
            End If
        End Set
    End Property

    Private _MaxMediaId As Integer
    Public Property MaxMediaId As Integer
        Get
            Return _MaxMediaId
        End Get
        Private Set(value As Integer)
            If _MaxMediaId.Equals(value) = False Then
                _MaxMediaId = value
                NotifyPropertyChanged("MaxMediaId")
            End If
        End Set
    End Property

    Private _UseNormalisation As Boolean
    Public Property UseNormalisation As Boolean
        Get
            Return _UseNormalisation
        End Get
        Set(value As Boolean)
            If _UseNormalisation.Equals(value) = False Then
                _UseNormalisation = value
                NotifyPropertyChanged("UseNormalisation")
            End If
        End Set
    End Property

    Private _NormalisationMode As NormalisationModeEnum
    Public Property NormalisationMode As NormalisationModeEnum
        Get
            Return _NormalisationMode
        End Get
        Set(value As NormalisationModeEnum)
            If _NormalisationMode.Equals(value) = False Then
                _NormalisationMode = value
                NotifyPropertyChanged("NormalisationMode")
                ' Swaps the target level only when it still holds the other mode's default.
                ' Example: level -8 with RMS, switching to EBUR128, becomes -4; switching back to
                ' RMS from -4 gives -8 again. A custom level such as -6 is kept. Exact Double
                ' equality works here because -8 and -4 are exactly representable.
                If _NormalisationMode = NormalisationModeEnum.EBUR128 AndAlso NormalisationdB = -8 Then
                    NormalisationdB = -4
                ElseIf _NormalisationMode = NormalisationModeEnum.RMS AndAlso NormalisationdB = -4 Then
                    NormalisationdB = -8
                End If
            End If
        End Set
    End Property

    Private _NormalisationdB As Double
    Public Property NormalisationdB As Double
        Get
            Return _NormalisationdB
        End Get
        Set(value As Double)
            If _NormalisationdB.Equals(value) = False Then
                _NormalisationdB = value
                NotifyPropertyChanged("NormalisationdB")
            End If
        End Set
    End Property

    Private _SetItemType As Boolean
    Public Property SetItemType As Boolean
        Get
            Return _SetItemType
        End Get
        Set(value As Boolean)
            If _SetItemType.Equals(value) = False Then
                _SetItemType = value
                NotifyPropertyChanged("SetItemType")
                ' On true, the current ItemType is copied into every item's ForceItemType; on
                ' false, each item reverts its own item type. ImportItems must not be Nothing when
                ' this flag changes.
                If SetItemType Then
                    For Each importItem In ImportItems
                        importItem.SourceSettings.ForceItemType = ItemType
                    Next
                Else
                    For Each importItem In ImportItems
                        importItem.RevertItemType()
                    Next
                End If
            End If
        End Set
    End Property

    Private _ItemType As MediaItemTypes
    Public Property ItemType As MediaItemTypes
        Get
            Return _ItemType
        End Get
        Set(value As MediaItemTypes)
            If _ItemType.Equals(value) = False Then
                _ItemType = value
                ' UpdateItemType(False) runs before the ItemType notification, so whatever it
                ' changes is already done when listeners react to the new type.
                UpdateItemType(False)
                NotifyPropertyChanged("ItemType")
                ' The new type is reapplied to every item only while SetItemType is on; when it is
                ' off, changing the type still calls RevertItemType on every item.
                If SetItemType Then
                    For Each importItem In ImportItems
                        importItem.SourceSettings.ForceItemType = ItemType
                    Next
                Else
                    For Each importItem In ImportItems
                        importItem.RevertItemType()
                    Next
                End If
            End If
        End Set
    End Property

    Private _SetCategory As Boolean
    Public Property SetCategory As Boolean
        Get
            Return _SetCategory
        End Get
        Set(value As Boolean)
            If _SetCategory.Equals(value) = False Then
                _SetCategory = value
                NotifyPropertyChanged("SetCategory")
                ' Applies the chosen category's description to every item, or has each item revert
                ' its category name; with no category selected, the null-conditional gives each
                ' item a category name of Nothing.
                If _SetCategory Then
                    For Each importItem In ImportItems
                        importItem.SourceSettings.CategoryName = Category?.Description
                    Next
                Else
                    For Each importItem In ImportItems
                        importItem.RevertCategoryName()
                    Next
                End If
            End If
        End Set
    End Property

    Private _Category As StationAttribute
    Public Property Category As StationAttribute
        Get
            Return _Category
        End Get
        Set(value As StationAttribute)
            ' As with the other reference properties, a null current category counts as a change,
            ' so assigning Nothing while already Nothing still runs the code below.
            If _Category Is Nothing OrElse _Category.Equals(value) = False Then
                _Category = value
                ' Keeps the cached category for the current item type in step with the selection,
                ' but only if that item type already has an entry in the cache.
                If _CategoryValueCache.ContainsKey(ItemType) Then _CategoryValueCache(ItemType) = value
                NotifyPropertyChanged("Category")
                ' A new category is pushed to the items only while SetCategory is on; unlike the
                ' ItemType setter, nothing is reverted when the flag is off.
                If _SetCategory Then
                    For Each importItem In ImportItems
                        importItem.SourceSettings.CategoryName = Category?.Description
                    Next
                End If
            End If
        End Set
    End Property

    Private _SetSchedulingInhibited As Boolean
    Public Property SetSchedulingInhibited As Boolean
        Get
            Return _SetSchedulingInhibited
        End Get
        Set(value As Boolean)
            If _SetSchedulingInhibited.Equals(value) = False Then
                _SetSchedulingInhibited = value
                NotifyPropertyChanged("SetSchedulingInhibited")
            End If
        End Set
    End Property

    Private _SchedulingInhibited As Boolean
    Public Property SchedulingInhibited As Boolean
        Get
            Return _SchedulingInhibited
        End Get
        Set(value As Boolean)
            If _SchedulingInhibited.Equals(value) = False Then
                _SchedulingInhibited = value
                NotifyPropertyChanged("SchedulingInhibited")
            End If
        End Set
    End Property

    Private _PostImportAction As PostImportActionEnum
    Public Property PostImportAction As PostImportActionEnum
        Get
            Return _PostImportAction
        End Get
        Set(value As PostImportActionEnum)
            If _PostImportAction.Equals(value) = False Then
                _PostImportAction = value
                NotifyPropertyChanged("PostImportAction")
            End If
        End Set
    End Property

    Private _SanitiseTitleArtistChevrons As Boolean
    Public Property SanitiseTitleArtistChevrons As Boolean
        Get
            Return _SanitiseTitleArtistChevrons
        End Get
        Set(value As Boolean)
            If _SanitiseTitleArtistChevrons.Equals(value) = False Then
                _SanitiseTitleArtistChevrons = value
                NotifyPropertyChanged("SanitiseTitleArtistChevrons")
            End If
        End Set
    End Property

    Private _DynamicListFieldsEnabled As Boolean
    Public Property DynamicListFieldsEnabled As Boolean
        Get
            Return _DynamicListFieldsEnabled
        End Get
        Set(value As Boolean)
            ' This setter assigns with no change check and raises no notification, so a bound view
            ' does not learn of changes made here.
            _DynamicListFieldsEnabled = value
        End Set
    End Property

    Public ReadOnly Property HasImportableFiles As Boolean
        Get
            ' True when at least one item is in the backing list; this throws if the list has not
            ' been assigned yet.
            Return _ImportItems.Count > 0
        End Get
    End Property

    Private _ReadSourceFilesProgress As ProgressClass
    Public Property ReadSourceFilesProgress As ProgressClass
        Get
            Return _ReadSourceFilesProgress
        End Get
        Set(value As ProgressClass)
            ' Progress objects follow the same null-or-different rule, so replacing one notifies
            ' bindings to attach to the new instance.
            If _ReadSourceFilesProgress Is Nothing OrElse _ReadSourceFilesProgress.Equals(value) = False Then
                _ReadSourceFilesProgress = value
                NotifyPropertyChanged("ReadSourceFilesProgress")
            End If
        End Set
    End Property

    Private _CreateSummaryProgress As ProgressClass
    Public Property CreateSummaryProgress As ProgressClass
        Get
            Return _CreateSummaryProgress
        End Get
        Set(value As ProgressClass)
            If _CreateSummaryProgress Is Nothing OrElse _CreateSummaryProgress.Equals(value) = False Then
                _CreateSummaryProgress = value
                NotifyPropertyChanged("CreateSummaryProgress")
            End If
        End Set
    End Property

    Private _UseExistingItemProgress As Boolean
    Public Property UseExistingItemProgress As Boolean
        Get
            Return _UseExistingItemProgress
        End Get
        Set(value As Boolean)
            If _UseExistingItemProgress.Equals(value) = False Then
                _UseExistingItemProgress = value
                NotifyPropertyChanged("UseExistingItemProgress")
            End If
        End Set
    End Property

    Private _ItemProgress As ProgressClass
    Public Property ItemProgress As ProgressClass
        Get
            Return _ItemProgress
        End Get
        Set(value As ProgressClass)
            If _ItemProgress Is Nothing OrElse _ItemProgress.Equals(value) = False Then
                _ItemProgress = value
                NotifyPropertyChanged("ItemProgress")
            End If
        End Set
    End Property

    Private _TotalImportProgress As ProgressClass
    Public Property TotalImportProgress As ProgressClass
        Get
            Return _TotalImportProgress
        End Get
        Set(value As ProgressClass)
            If _TotalImportProgress Is Nothing OrElse _TotalImportProgress.Equals(value) = False Then
                _TotalImportProgress = value
                NotifyPropertyChanged("TotalImportProgress")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Sets the status to Importing before the Try, so the Finally always returns it to Idle,
    ''' whether the import succeeds, fails or throws. The result carries either the imported count
    ''' or the exception.
    ''' </summary>
    Public Async Function RunImportAsync(items As List(Of MediaImportItem), silentMode As Boolean) As Task(Of IntegerResult)
        Status = ImporterStatusEnum.Importing
        Try
            Dim importedCount As Integer = Await RunImportInternalAsync(items, silentMode)
            Return New IntegerResult(importedCount)
        Catch ex As Exception
            ' The error reporter gets the importing caption, the exception and the silentMode
            ' flag, and the string it returns is stored as the failed result's FailMessage instead
            ' of the exception being rethrown.
            Dim failMessage As String = ___BRDebug.ReportError(My.Resources.DatabaseResources.ImportingFilesText, ex, silentMode)
            Return New IntegerResult(ex) With {.FailMessage = failMessage}
        Finally
            ' Clears the total progress caption and sets its progress to zero on every exit path;
            ' TotalImportProgress must be assigned, or this cleanup itself throws.
            TotalImportProgress.CurrentActionCaption = ""
            TotalImportProgress.CurrentActionProgress = 0
            Status = ImporterStatusEnum.Idle
        End Try
    End Function

End Class

End Namespace
