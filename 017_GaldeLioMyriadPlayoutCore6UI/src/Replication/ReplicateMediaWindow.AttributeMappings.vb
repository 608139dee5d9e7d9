' Attribute-mapping and media-ID side of the replication window. The matching mode and
' force-redownload settings re-run the media ID update whenever media items are loaded. Local
' copies are built by deep-copying each remote item, rebuilding its attributes from the new local
' attributes and the remote-to-local matches, and then refreshing the copy from the local
' database. Edits to the matched-attribute collection re-evaluate whether mappings can be saved,
' and the remote attribute browser is gated on the replication client's connection.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows
Imports GaldeLio.Common6.UI.EnumerationExtension
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.Connections.Responses
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPlayoutCore6.Connections.SignalR
Imports GaldeLio.MyriadPlayoutCore6.Replication
Imports Prism.Commands
Imports GaldeLio.MyriadDatabaseCore6.UI

Namespace Replication
Partial Public Class ReplicateMediaWindow
    Inherits Window
    Implements INotifyPropertyChanged

#Region "Declarations"

#End Region

#Region "Properties"
    Public ReadOnly Property SaveMappingsCommand As DelegateCommand = New DelegateCommand(AddressOf SaveMappingsAsync, AddressOf CanSaveMappings)
    Public Property NewAttributes As ObservableCollection(Of StationAttribute) = New ObservableCollection(Of StationAttribute)
    Public Property LocalStationId As Integer

    ''' <summary>
    ''' The list is built once on first read and then cached, so every later binding gets the same
    ''' instance. The None value is shown with the "next available in range" text.
    ''' </summary>
    Public ReadOnly Property MediaIdMatchingModes As List(Of EnumerationMember)
        Get
            If _MediaIdMatchingModes IsNot Nothing Then
                Return _MediaIdMatchingModes
            End If

            Dim oOptions As New List(Of EnumerationMember) From {
                New EnumerationMember With {.Value = MediaIdMatchingModeEnum.None, .Description = My.Resources.PlayoutStringResources.NextAvailableInRangeText},
                New EnumerationMember With {.Value = MediaIdMatchingModeEnum.ByMediaId, .Description = My.Resources.PlayoutStringResources.MatchByMediaIdText},
                New EnumerationMember With {.Value = MediaIdMatchingModeEnum.ByExtReference, .Description = My.Resources.PlayoutStringResources.MatchByExternalReferenceText},
                New EnumerationMember With {.Value = MediaIdMatchingModeEnum.ByGuid, .Description = My.Resources.PlayoutStringResources.MatchViaUniqueIdGuidText}
                                          }
            _MediaIdMatchingModes = oOptions
            Return _MediaIdMatchingModes
        End Get
    End Property

    Public Property MediaIdMatching As MediaIdMatchingModeEnum
        Get
            Return _MediaIdMatching
        End Get
        Set(value As MediaIdMatchingModeEnum)
            ' Only a real change counts. Local IDs are recalculated only when media items are
            ' loaded, and listeners are notified after that update.
            If _MediaIdMatching.Equals(value) = False Then
                _MediaIdMatching = value

                If HasItems(MediaItems) Then
                    UpdateMediaIdsCommand.Execute()
                End If

                NotifyPropertyChanged(NameOf(MediaIdMatching))
            End If
        End Set
    End Property

    Public Property ForceReDownload As Boolean
        Get
            Return _ForceReDownload
        End Get
        Set(value As Boolean)
            ' Unlike MediaIdMatching, the change notification is raised before the media ID update
            ' runs.
            If _ForceReDownload.Equals(value) = False Then
                _ForceReDownload = value
                NotifyPropertyChanged(NameOf(ForceReDownload))

                If HasItems(MediaItems) Then
                    UpdateMediaIdsCommand.Execute()
                End If
            End If
        End Set
    End Property

    Public ReadOnly Property UpdateMediaIdsCommand As DelegateCommand
        Get
            Return _UpdateMediaIdsCommand
        End Get
    End Property

    Public ReadOnly Property DisplayRemoteStationAttributesCommand As DelegateCommand
        Get
            Return _DisplayRemoteStationAttributesCommand
        End Get
    End Property

    ''' <summary>
    ''' A replication client is required. A missing _ResClient does not block the command, but one
    ''' that is present must be Connected.
    ''' </summary>
    Private Function CanExecuteRemoteCommand() As Boolean
        If _ReplicationClient Is Nothing Then Return False
        If _ResClient IsNot Nothing AndAlso _ResClient.ConnectionState <> ConnectionStateEnum.Connected Then Return False
        Return True
    End Function

    ''' <summary>
    ''' The same checks as CanExecuteRemoteCommand are repeated, so direct calls to this method are
    ''' guarded too.
    ''' </summary>
    Private Sub DisplayRemoteStationAttributes()
        If _ReplicationClient Is Nothing Then Exit Sub
        If _ResClient IsNot Nothing AndAlso _ResClient.ConnectionState <> ConnectionStateEnum.Connected Then Exit Sub

        'Get the Remote Station Attributes!
        Dim oAttribute As New StationAttribute(LocalStationId, MediaItemTypes.NotSet, AttributeTypeInfo.AttributesTypeEnum.Genre, 0, "")
        ' A Genre attribute with number 0 for the local station seeds the selection window. The
        ' window is opened modeless and owned by this window, and it reads from the remote
        ' database wrapper.
        Dim oWindow As Window = New SelectStationAttributeWindow(_RemoteDatabaseWrapper, MediaItemTypes.NotSet, oAttribute, False)
        oWindow.Owner = Me
        oWindow.Show()
    End Sub

    Public Property MatchedAttributes As ObservableCollection(Of MatchedAttribute)
        Get
            Return _MatchedAttributes
        End Get
        Set(value As ObservableCollection(Of MatchedAttribute))
            ' The comparison is by reference for ObservableCollection. Assigning the same instance
            ' does nothing. Otherwise the old collection is cleared first, which empties it for
            ' any other holder and raises its CollectionChanged while it is still hooked.
            If _MatchedAttributes Is Nothing OrElse _MatchedAttributes.Equals(value) = False Then
                _MatchedAttributes?.Clear()
                _MatchedAttributes = value
                NotifyPropertyChanged(NameOf(MatchedAttributes))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Because the field is wired with Handles, assigning a new collection moves this handler to
    ''' it. Any add, remove or clear then refreshes SaveMappingsCommand's enabled state.
    ''' </summary>
    Private Sub _MatchedAttributes_CollectionChanged(sender As Object, e As System.Collections.Specialized.NotifyCollectionChangedEventArgs) Handles _MatchedAttributes.CollectionChanged
        SaveMappingsCommand.RaiseCanExecuteChanged()
    End Sub

    Public ReadOnly Property AutoDetectMappingsCommand As DelegateCommand
        Get
            Return _AutoDetectMappingsCommand
        End Get
    End Property
#End Region

#Region "Methods"
    ''' <summary>
    ''' The remote item is deep-copied so mapping never alters the remote view. The copy receives
    ''' the precomputed local media ID and drops its scheduling before it is stored as LocalItem.
    ''' </summary>
    Private Sub UpdateLocalMediaItems()
        For Each item As ReplicateMediaItemInfo In MediaItems
            Dim oLocalMediaItem As MediaItemViewModel = item.RemoteItem.DeepCopy
            MapRemoteAttributesToLocal(oLocalMediaItem)
            oLocalMediaItem.MediaItem.MediaId = item.LocalMediaId
            oLocalMediaItem.MediaItem.ItemScheduling = Nothing
            item.LocalItem = oLocalMediaItem
        Next
    End Sub

    Private Sub MapRemoteAttributesToLocal(item As MediaItemViewModel)
        ' Remote attributes must be read before the next line clears ItemAttributes, or there
        ' would be nothing left to map.
        Dim oRemoteAttributes As List(Of ItemAttribute) = item.MediaItem.GetAttributesForStation(_RemoteStationId)
        item.MediaItem.ItemAttributes.Clear()
        If HasItems(NewAttributes) Then

            ' Only new attributes belonging to the local station are added. Entries for other
            ' stations in NewAttributes are ignored.
            Dim oNewLocalAttributes As List(Of StationAttribute) = (From n As StationAttribute In NewAttributes
                Where n.StationId = LocalStationId
                Select n).ToList
            For Each localAttribute In oNewLocalAttributes
                'Existing mapped or created new local attribute...
                item.MediaItem.AddAttribute(LocalStationId, localAttribute.AttributeType, localAttribute.AttributeNumber)
            Next
        End If

        'Old way by default, by the AttributeNumber, and this is then modified by the new matched attributes map
        If HasItems(oRemoteAttributes) AndAlso HasItems(MatchedAttributes) Then
            For Each singleAttribute As ItemAttribute In oRemoteAttributes
                Dim currentRemoteAttribute As ItemAttribute = singleAttribute
                ' Remote attributes are matched on both type and number, and one remote attribute
                ' may map to several local ones.
                Dim oMatchedAttributes As List(Of MatchedAttribute) = (From n As MatchedAttribute In MatchedAttributes
                                                                       Where n.RemoteAttribute.AttributeType = currentRemoteAttribute.AttributeType AndAlso
                                                                           n.RemoteAttribute.AttributeNumber = currentRemoteAttribute.AttributeNumber).ToList()
                For Each singleMatchedAttribute As MatchedAttribute In oMatchedAttributes
                    If singleMatchedAttribute Is Nothing Then Continue For
                    Dim oLocalAttribute As StationAttribute = singleMatchedAttribute.LocalAttribute
                    If oLocalAttribute Is Nothing Then Continue For

                    'Add attribute to Local
                    Dim iExistingCount As Integer = item.MediaItem.GetAttributeNumbers(LocalStationId, oLocalAttribute.AttributeType).Count
                    ' Per-type limits count what the item already has, including attributes added
                    ' from NewAttributes above. Region allows two, so a third matched region is
                    ' skipped. Language is unlimited. Every other type allows one, so if a Genre
                    ' was already added from NewAttributes, a matched Genre is skipped.
                    Select Case oLocalAttribute.AttributeType
                        Case AttributeTypeInfo.AttributesTypeEnum.Region
                            If iExistingCount >= 2 Then Continue For

                        Case AttributeTypeInfo.AttributesTypeEnum.Language
                            'Multiple languages allowed
                        Case Else
                            If iExistingCount >= 1 Then Continue For
                    End Select
                    item.MediaItem.AddAttribute(LocalStationId, oLocalAttribute.AttributeType, oLocalAttribute.AttributeNumber)
                Next

            Next
        End If

        ' The copy is finally refreshed from the local database using the local station and
        ' _AttributeStationId, after all attributes are in place.
        DbCoreShared.SetMediaItemViewModelFromDatabase(item, _MyriadDatabase, LocalStationId, _AttributeStationId)
    End Sub
#End Region

End Class
End Namespace
