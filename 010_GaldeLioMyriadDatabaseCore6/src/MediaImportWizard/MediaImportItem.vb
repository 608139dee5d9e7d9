Imports System.ComponentModel
Imports System.Text.RegularExpressions
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6

Namespace MediaImportWizard

    ''' <summary>
    ''' One file or list row waiting to be imported: the settings read from the source, the
    ''' settings the import writes, and how the item fared.
    ''' </summary>
    Public Class MediaImportItem

        ''' <summary>
        ''' OK is 0: an item the import brought in ends with no other status (Nothing). Success is
        ''' the name the import's outcome gives OK.
        ''' </summary>
        Public Enum StatusEnum
            OK = 0
            Success = OK
            Idle
            Waiting
            Failed
            ImportedWithErrors
            SomePropertyErrors
            NoItemType
            NoSourceMediaId
            NoDestMediaId
            MediaIdOutOfRange
            DestMediaIdInUse
            AccessDenied
        End Enum

        Public Enum ItemTitlingEnum
            FromFile
            FromFilename
        End Enum

        ''' <summary>
        ''' What the import reported for the item, one line a remark.
        ''' </summary>
        Public Class ImportResult
            Public ReadOnly Property Comments As New List(Of String)
        End Class

        Public ReadOnly Property SourceSettings As New MediaImportSourceSettings
        Public ReadOnly Property DestSettings As New MediaImportItemSettings
        Public Property Status As StatusEnum
        Public Property Result As ImportResult
        Public Property MediaFile As String

        Private _ResolvedMediaFile As String
        ''' <summary>
        ''' The file actually imported; the media file itself until another location is set.
        ''' </summary>
        Public Property ResolvedMediaFile As String
            Get
                Return If(_ResolvedMediaFile, MediaFile)
            End Get
            Set(value As String)
                _ResolvedMediaFile = value
            End Set
        End Property

        Public Property ListFileRow As ListFileRow
        Public Property WillImport As Boolean
        Public Property WillOverwrite As Boolean
        Public Property DidImport As Boolean

        ''' <summary>
        ''' The parse errors of the list row the item came from.
        ''' </summary>
        Public ReadOnly Property ParseErrors As List(Of ParseError)
            Get
                Return ListFileRow?.ParseErrors
            End Get
        End Property

        Public ReadOnly Property HasParseErrors As Boolean
            Get
                Return ParseErrors IsNot Nothing AndAlso ParseErrors.Count > 0
            End Get
        End Property

        Private _OriginalsKept As Boolean
        Private _OriginalItemType As MediaItemTypes?
        Private _OriginalCategoryName As String

        ''' <summary>
        ''' Remembers the item type and category read from the source, before an importer forces
        ''' its own; Revert... puts them back.
        ''' </summary>
        Friend Sub KeepOriginalSettings()
            If _OriginalsKept Then Return
            _OriginalItemType = SourceSettings.ForceItemType
            _OriginalCategoryName = SourceSettings.CategoryName
            _OriginalsKept = True
        End Sub

        Public Sub RevertItemType()
            If _OriginalsKept Then SourceSettings.ForceItemType = _OriginalItemType
        End Sub

        Public Sub RevertCategoryName()
            If _OriginalsKept Then SourceSettings.CategoryName = _OriginalCategoryName
        End Sub

        ''' <summary>
        ''' The first run of digits in the text, e.g. "Cut 01234 - Song" gives 1234; Nothing when
        ''' there is none or it is too long for an Integer.
        ''' </summary>
        Public Shared Function FirstDigitsGroup(text As String) As Integer?
            If String.IsNullOrEmpty(text) Then Return Nothing
            Dim m = Regex.Match(text, "\d+")
            Dim value As Integer
            If m.Success AndAlso Integer.TryParse(m.Value, value) Then Return value
            Return Nothing
        End Function

    End Class

    ''' <summary>
    ''' The import settings of one item, with what the media file import itself doesn't take:
    ''' the media id, category name, image, copyright, custom fields, first note and display
    ''' texts, which are applied to the item after it is imported.
    ''' </summary>
    Public Class MediaImportItemSettings
        Inherits MyriadMedia.ImportFileSettings

        Public Property MediaId As Integer?
        Public Property CategoryName As String
        Public Property SecondaryCategoryName As String
        Public Property ForceImage As String
        Public Property Copyright As New MediaCopyright
        Public Property CustomFields As Dictionary(Of Integer, String)
        Public Property ForceFirstNote As String
        Public Property ForceDisplayAs As String
        Public Property ForceDisplayBy As String

        Public ReadOnly Property HasCustomValues As Boolean
            Get
                Return CustomFields IsNot Nothing AndAlso CustomFields.Count > 0
            End Get
        End Property

        ''' <summary>
        ''' The artists joined with ", ", or the first artist name when no list is set.
        ''' </summary>
        Public ReadOnly Property ArtistsSummary As String
            Get
                If ForceArtistNames IsNot Nothing AndAlso ForceArtistNames.Count > 0 Then Return String.Join(", ", ForceArtistNames)
                Return ForceFirstArtistName
            End Get
        End Property

        ''' <summary>
        ''' Copies every setting to dest; lists and the copyright are copied, not shared.
        ''' </summary>
        Public Sub CopyTo(dest As MediaImportItemSettings)
            If dest Is Nothing Then Return
            For Each p In GetType(MediaImportItemSettings).GetProperties()
                If p.CanRead AndAlso p.CanWrite AndAlso p.GetIndexParameters().Length = 0 Then p.SetValue(dest, p.GetValue(Me))
            Next
            If ForceArtistNames IsNot Nothing Then dest.ForceArtistNames = New List(Of String)(ForceArtistNames)
            If ForceAttributes IsNot Nothing Then dest.ForceAttributes = New List(Of ItemAttribute)(ForceAttributes)
            If CustomFields IsNot Nothing Then dest.CustomFields = New Dictionary(Of Integer, String)(CustomFields)
            dest.Copyright = New MediaCopyright
            If Copyright IsNot Nothing Then
                For Each p In GetType(MediaCopyright).GetProperties()
                    If p.CanRead AndAlso p.CanWrite AndAlso p.GetIndexParameters().Length = 0 Then p.SetValue(dest.Copyright, p.GetValue(Copyright))
                Next
            End If
        End Sub

        ''' <summary>
        ''' Sets the copyright fields, custom fields, first note, display texts and release year
        ''' that are given on the imported item. True when anything changed.
        ''' </summary>
        Public Function ApplyToMediaItem(item As MediaItem) As Boolean
            If item Is Nothing Then Return False
            Dim dirty = False
            Dim setText = Sub(current As String, value As String, assign As Action(Of String))
                              If value > "" AndAlso current <> value Then assign(value) : dirty = True
                          End Sub
            If Copyright IsNot Nothing Then
                If item.Copyright Is Nothing Then item.Copyright = New MediaCopyright
                Dim cr = item.Copyright
                setText(cr.Address, Copyright.Address, Sub(v) cr.Address = v)
                setText(cr.Composer, Copyright.Composer, Sub(v) cr.Composer = v)
                setText(cr.CopyrightTitle, Copyright.CopyrightTitle, Sub(v) cr.CopyrightTitle = v)
                setText(cr.ISRC, Copyright.ISRC, Sub(v) cr.ISRC = v)
                setText(cr.License, Copyright.License, Sub(v) cr.License = v)
                setText(cr.Lyricist, Copyright.Lyricist, Sub(v) cr.Lyricist = v)
                setText(cr.Performer, Copyright.Performer, Sub(v) cr.Performer = v)
                setText(cr.Promoter, Copyright.Promoter, Sub(v) cr.Promoter = v)
                setText(cr.PRS, Copyright.PRS, Sub(v) cr.PRS = v)
                setText(cr.Publisher, Copyright.Publisher, Sub(v) cr.Publisher = v)
                setText(cr.RecordingNumber, Copyright.RecordingNumber, Sub(v) cr.RecordingNumber = v)
                setText(cr.RecordLabel, Copyright.RecordLabel, Sub(v) cr.RecordLabel = v)
                If Copyright.MusicDuration > TimeSpan.Zero AndAlso cr.MusicDuration <> Copyright.MusicDuration Then cr.MusicDuration = Copyright.MusicDuration : dirty = True
                If Copyright.StartOffset > TimeSpan.Zero AndAlso cr.StartOffset <> Copyright.StartOffset Then cr.StartOffset = Copyright.StartOffset : dirty = True
                If Copyright.TotalDuration > TimeSpan.Zero AndAlso cr.TotalDuration <> Copyright.TotalDuration Then cr.TotalDuration = Copyright.TotalDuration : dirty = True
                setText(cr.Custom1, ForceCopyrightCustom1, Sub(v) cr.Custom1 = v)
                setText(cr.Custom2, ForceCopyrightCustom2, Sub(v) cr.Custom2 = v)
                setText(cr.Custom3, ForceCopyrightCustom3, Sub(v) cr.Custom3 = v)
                setText(cr.Custom4, ForceCopyrightCustom4, Sub(v) cr.Custom4 = v)
            End If
            If HasCustomValues Then
                If item.CustomFields Is Nothing Then item.CustomFields = New Dictionary(Of Integer, String)
                For Each kv In CustomFields
                    Dim current As String = Nothing
                    If Not item.CustomFields.TryGetValue(kv.Key, current) OrElse current <> kv.Value Then
                        item.CustomFields(kv.Key) = kv.Value
                        dirty = True
                    End If
                Next
            End If
            If ForceFirstNote > "" Then
                If item.Notes Is Nothing Then item.Notes = New ObjectModel.ObservableCollection(Of MediaNote)
                If item.Notes.Count = 0 Then
                    item.Notes.Add(New MediaNote(ForceFirstNote, NoteType.NotesTypeEnum.Presenter))
                    dirty = True
                ElseIf item.Notes(0).Notes <> ForceFirstNote Then
                    item.Notes(0).Notes = ForceFirstNote
                    dirty = True
                End If
            End If
            setText(item.DisplayAs, ForceDisplayAs, Sub(v) item.DisplayAs = v)
            setText(item.DisplayBy, ForceDisplayBy, Sub(v) item.DisplayBy = v)
            If ForceFirstReleaseYear > 0 AndAlso item.FirstReleaseYear.GetValueOrDefault <> ForceFirstReleaseYear Then
                item.FirstReleaseYear = CShort(ForceFirstReleaseYear)
                dirty = True
            End If
            Return dirty
        End Function

    End Class

    ''' <summary>
    ''' The settings read from the source (a list file row or another database), and the fields a
    ''' list file column can be mapped to.
    ''' </summary>
    Public Class MediaImportSourceSettings
        Inherits MediaImportItemSettings

        Public Enum MediaItemFieldId
            TitleId
            AllArtistsId
            ArtistName1Id
            ArtistName2Id
            ArtistName3Id
            ArtistName4Id
            ArtistName5Id
            DescriptionId
            AlbumId
            MediaIdId
            OverallStartId
            OverallEndId
            IntroStartId
            IntroEndId
            HookStartId
            HookEndId
            ExtroId
            EndTypeId
            FileNameId
            ItemTypeId
            ExternalReferenceId
            SourceReferenceId
            CustomFieldId
            StartDateId
            EndDateId
            DeleteAfterDateId
            DisplayAsId
            DisplayById
            Image1FilenameId
            IsSweeperId
            Notes1Id
            MusicBrainzIdId
            ComposersId
            ISRCId
            LicenseOrganisationId
            LyricistsId
            PerformersId
            PromotersId
            PRSTunecodeId
            PublishersId
            RecordingNumberId
            RecordLabelId
            CopyrightStatementTitleId
            CopyrightStatement1Id
            CopyrightStatement2Id
            CopyrightStatement3Id
            CopyrightStatement4Id
            ReleaseYearId
            TimingsAreRelativeId
            CategoryId
            Category2Id
            attributepalette1TypeId
            attributepalette1GenderId
            attributepalette1EraId
            attributepalette1EnergyId
            attributepalette1TempoId
            attributepalette1TextureId
            attributepalette1MoodId
            attributepalette1BurnoutId
            tagsId
            BounditemMediaIdId
            BoundItemMediaPositionId
        End Enum

    End Class

    ''' <summary>
    ''' A media item field and the list file column names (lower case) that map to it.
    ''' </summary>
    Public Class FieldDef
        Public ReadOnly Property FieldId As MediaImportSourceSettings.MediaItemFieldId
        Public ReadOnly Property Names As List(Of String)

        Public Sub New(fieldId As MediaImportSourceSettings.MediaItemFieldId, ParamArray names() As String)
            _FieldId = fieldId
            _Names = New List(Of String)(names)
        End Sub
    End Class

End Namespace
