Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports GaldeLio.Common6
Imports GaldeLio.MyriadMediaEngineCore6

Namespace MediaImportWizard

    Partial Public Class MediaImporter
        Implements INotifyPropertyChanged

        Public Event ItemsSet(ByVal sender As Object, ByVal e As EventArgs)
        Public Event ItemsCleared(ByVal sender As Object, ByVal e As EventArgs)
        ''' <summary>
        ''' Additions and removals pass MediaImportItemEventArgs; setting and clearing pass plain
        ''' EventArgs.
        ''' </summary>
        Public Event ItemsAdded(ByVal sender As Object, ByVal e As MediaImportItemEventArgs)
        Public Event ItemsRemoved(ByVal sender As Object, ByVal e As MediaImportItemEventArgs)

        Public Event Cancelled(ByVal sender As Object, ByVal e As EventArgs)

        ''' <summary>
        ''' An importer for the station, working as the user; updateExistingMediaMode rewrites existing
        ''' items instead of importing new ones. A new import starts from the first free media id.
        ''' </summary>
        Public Sub New(database As MyriadDatabase, profileName As String, stationInfo As StationInfo, currentUser As MyriadUser, updateExistingMediaMode As Boolean)
            _CategoryValueCache = New Dictionary(Of MediaItemTypes, StationAttribute)
            _ImportItems = New List(Of MediaImportItem)
            _MyriadDatabase = database
            _ProfileName = profileName
            _StationInfo = stationInfo
            _CurrentUser = currentUser
            _UpdateExistingMediaMode = updateExistingMediaMode
            _AttributesStationId = If(stationInfo Is Nothing, 0, database.GetStationAttributesId(stationInfo.StationId))
            _MaxMediaId = CInt(database.MaxMediaId)
            _AudioFormat = database.DatabaseSettings.Media.PrimaryAudioFormat
            _NormalisationMode = NormalisationModeEnum.RMS
            _NormalisationdB = -8
            _Separator1 = "-"
            _Separator2 = "_"
            _ReadSourceFilesProgress = New ProgressClass
            _CreateSummaryProgress = New ProgressClass
            _ItemProgress = New ProgressClass
            _TotalImportProgress = New ProgressClass
            If Not updateExistingMediaMode Then ReadStartMediaId()
        End Sub

        Public ReadOnly Property ProfileName As String
        Public ReadOnly Property StationInfo As StationInfo

        ''' <summary>
        ''' The station whose categories and attributes the items get: the station's own, or the
        ''' station it shares them with.
        ''' </summary>
        Private ReadOnly _AttributesStationId As Integer

        ''' <summary>
        ''' True when the import runs as a task away from the user, with progress sent back to them.
        ''' </summary>
        Public Property IsRemoteMode As Boolean

        ''' <summary>
        ''' The media custom field types of the database, read by InitialiseAsync.
        ''' </summary>
        Public Property CustomFields As List(Of MediaCustomFieldType)

        Private _Status As ImporterStatusEnum
        Public Property Status As ImporterStatusEnum
            Get
                Return _Status
            End Get
            Set(value As ImporterStatusEnum)
                If Not _Status.Equals(value) Then
                    _Status = value
                    NotifyPropertyChanged("Status")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The items as the import reaches them, for a viewer of its progress.
        ''' </summary>
        Public ReadOnly Property OutputItems As New ImportOutput

        Public Class ImportOutput
            Public ReadOnly Property Results As New ObservableCollection(Of Object)

            ''' <summary>
            ''' Lists the item ahead of those already listed, so the latest comes first.
            ''' </summary>
            Public Sub ResultsAddBefore(item As Object, index As Object)
                Results.Insert(0, item)
            End Sub

            ''' <summary>
            ''' Lists the item after those already listed, in the order of the run.
            ''' </summary>
            Public Sub ResultsAddAfter(item As Object, index As Object)
                Results.Add(item)
            End Sub
        End Class

        Private _ErrorSummary As String
        ''' <summary>
        ''' One line for each problem the items have, with how many items have it; Nothing when none has.
        ''' </summary>
        Public Property ErrorSummary As String
            Get
                Return _ErrorSummary
            End Get
            Private Set(value As String)
                If _ErrorSummary <> value Then
                    _ErrorSummary = value
                    NotifyPropertyChanged("ErrorSummary")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The list file kinds an item list can be read from.
        ''' </summary>
        Public Shared ReadOnly IMPORTABLE_LIST_EXT As String() = {".csv", ".txt", ".xls", ".xlsx"}

        ''' <summary>
        ''' The media file kinds that can be imported, set by InitialiseAsync.
        ''' </summary>
        Public Property AllowedAudioExtensions As String() = {}

        ''' <summary>
        ''' The html report of the last import; Nothing until GenerateReport makes it.
        ''' </summary>
        Private _Report As String
        ''' <summary>
        ''' When the last import ended; Nothing before the first.
        ''' </summary>
        Private _LastImportDate As Object
        ''' <summary>
        ''' The next id the summary hands out when allocating from a specific id.
        ''' </summary>
        Private _RollingSpecificId As Integer
        Private _GoodItemCount As Integer
        Private _BadItemCount As Integer
        Private _WillOverwriteItemCount As Integer
        Private _AdvertCategories As List(Of StationAttribute)
        Private _LinkCategories As List(Of StationAttribute)
        Private _NewsCategories As List(Of StationAttribute)
        Private _SongCategories As List(Of StationAttribute)
        Private _Separator1 As String
        Private _Separator2 As String
        Private _ItemTitling As MediaImportItem.ItemTitlingEnum
        Private _StartMediaId As Integer
        Private _OverwriteMode As OverwriteModeEnum
        Private _UseMediaIdOffset As Boolean
        Private _MediaIdOffset As Integer
        Private _IlmCheckExisting As Boolean

        ''' <summary>
        ''' Brings back the category chosen last for the current item type; once the category lists
        ''' have been read, a type with none chosen gets no category.
        ''' </summary>
        Private Sub UpdateItemType(categoriesRead As Boolean)
            Dim cached As StationAttribute = Nothing
            If _CategoryValueCache.TryGetValue(ItemType, cached) Then
                Category = cached
            ElseIf categoriesRead Then
                Category = Nothing
            End If
        End Sub

        ''' <summary>
        ''' Titles the items read from media files (not from list rows) as ItemTitling says: from the
        ''' file name, "Artist - Title" split at Separator1, with Separator2 read as a space; or from the
        ''' file's own tags, so no title or artist is forced.
        ''' </summary>
        Private Sub SetTitling()
            If _ImportItems Is Nothing Then Return
            For Each item In _ImportItems.Where(Function(it) it.ListFileRow Is Nothing AndAlso IO.File.Exists(it.MediaFile))
                With item.SourceSettings
                    If ItemTitling = MediaImportItem.ItemTitlingEnum.FromFilename Then
                        Dim name As String = IO.Path.GetFileNameWithoutExtension(item.MediaFile)
                        If Separator2 > "" Then name = name.Replace(Separator2, " ")
                        Dim splitAt As Integer = If(Separator1 > "", name.IndexOf(Separator1, StringComparison.Ordinal), -1)
                        If splitAt > 0 Then
                            .ForceFirstArtistName = name.Substring(0, splitAt).Trim
                            .ForceItemTitle = name.Substring(splitAt + Separator1.Length).Trim
                        Else
                            .ForceFirstArtistName = Nothing
                            .ForceItemTitle = name.Trim
                        End If
                    Else
                        .ForceFirstArtistName = Nothing
                        .ForceItemTitle = Nothing
                    End If
                End With
            Next
        End Sub

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
        Protected Sub NotifyPropertyChanged(ByVal propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub

        ''' <summary>
        ''' Chooses whether a created summary describes the source settings or the destination
        ''' settings.
        ''' </summary>
        Public Enum CreateSummaryEnum
            SourceSettings = 0
            DestSettings = 1
            ' The import wizard allocates ids from the source settings; the update wizard copies
            ' them into the destination settings first.
            AllocatingDestinationMediaIds = SourceSettings
            UpdateMediaInfo = DestSettings
        End Enum

    End Class
End Namespace
