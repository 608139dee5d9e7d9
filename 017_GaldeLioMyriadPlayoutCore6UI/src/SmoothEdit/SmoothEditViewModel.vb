Imports GaldeLio.MyriadPlayoutCore6.UI.SmoothEdit
Imports GaldeLio.MyriadDatabaseCore6
Imports System.ComponentModel

Namespace SmoothEdit

    ''' <summary>
    ''' Contains information required by the <see cref="SmoothEditWindow"/>
    ''' </summary>
    Public Class SmoothEditViewModel
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Property names are passed as literal strings throughout, so renaming a property also
        ''' needs every matching string changed, or bindings stop updating.
        ''' </summary>
        Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
        End Sub

#Region "Basic Properties"

        ''' <summary>
        ''' Read by BoundItemMediaId for captions and by every station, attribute and preset read,
        ''' all of which call through it without a null check except the caption lookup.
        ''' </summary>
        Private _MyriadDatabase As MyriadDatabase
        ''' <summary>
        ''' Contains a reference to the database required for the smooth edit
        ''' </summary>
        Public Property MyriadDatabase() As MyriadDatabase
            Get
                Return Me._MyriadDatabase
            End Get
            Set(value As MyriadDatabase)
                ' Reference-typed setters in this class follow one rule: they raise only when the
                ' value differs, and a null current value always takes the new value and raises,
                ' even when Nothing is assigned again.
                If (Me._MyriadDatabase Is Nothing OrElse Not Me._MyriadDatabase.Equals(value)) Then
                    Me._MyriadDatabase = value
                    Me.NotifyPropertyChanged("MyriadDatabase")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The station the editor was opened for. GetSelectedStationId falls back to it, and
        ''' IsSchedulePlusEnabled tests only this station.
        ''' </summary>
        Private _StationId As Integer
        ''' <summary>
        ''' Contains the Station ID
        ''' </summary>
        Public Property StationId() As Integer
            Get
                Return Me._StationId
            End Get
            Set(value As Integer)
                If (Not Me._StationId.Equals(value)) Then
                    Me._StationId = value
                    Me.NotifyPropertyChanged("StationId")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Used by the MediaItem setter to choose which per-station entry becomes SelectedStation
        ''' when none is selected yet.
        ''' </summary>
        Private _AttributesStationId As Integer
        ''' <summary>
        ''' Contains the Station ID for the attributes
        ''' </summary>
        Public Property AttributesStationId() As Integer
            Get
                Return Me._AttributesStationId
            End Get
            Set(value As Integer)
                If (Not Me._AttributesStationId.Equals(value)) Then
                    Me._AttributesStationId = value
                    Me.NotifyPropertyChanged("AttributesStationId")
                End If
            End Set
        End Property

        Private _IsLoading As Boolean
        ''' <summary>
        ''' True = The smooth edit is being loaded
        ''' </summary>
        Public Property IsLoading() As Boolean
            Get
                Return Me._IsLoading
            End Get
            Set(value As Boolean)
                If (Not Me._IsLoading.Equals(value)) Then
                    Me._IsLoading = value
                    Me.NotifyPropertyChanged("IsLoading")
                End If
            End Set
        End Property
        ''' <summary>
        ''' The inverse of IsLoading, taken from the property rather than the field.
        ''' </summary>
        Private Function IsNotLoading() As Boolean
            Return Not Me.IsLoading
        End Function

        Private _IsEdited As Boolean
        ''' <summary>
        ''' True = The user has edited data in this view model
        ''' </summary>
        Public Property IsEdited() As Boolean
            Get
                Return Me._IsEdited
            End Get
            Set(value As Boolean)
                ' IsEditedChanged is raised before PropertyChanged. Setting True also clears
                ' IsNewItem, so once edited, an item is no longer treated as new. Setting False
                ' leaves IsNewItem unchanged.
                If (Not Me._IsEdited.Equals(value)) Then
                    Me._IsEdited = value
                    RaiseEvent IsEditedChanged(Me, Me._IsEdited)
                    Me.NotifyPropertyChanged("IsEdited")
                    If (value) Then
                        Me.IsNewItem = False
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' Carries the new IsEdited value each time it changes, in either direction.
        ''' </summary>
        Event IsEditedChanged(ByVal sender As SmoothEditViewModel, ByVal isEdited As Boolean)

        ''' <summary>
        ''' Raised by SetNewExternalAudioFile with the media item whose location has just changed.
        ''' </summary>
        Event ExternalAudioFileChanged(ByVal sender As SmoothEditViewModel, ByVal newInfo As MyriadMediaEngineCore6.MediaItem)

        ''' <summary>
        ''' Raised when the media item reports an ItemType change; the change also marks the item
        ''' edited outside loading.
        ''' </summary>
        Event ItemTypeChanged(ByVal sender As SmoothEditViewModel, ByVal e As EventArgs)

        ''' <summary>
        ''' Raised once for each note added to the media item's notes collection.
        ''' </summary>
        Event NoteAdded(ByVal sender As SmoothEditViewModel, ByVal note As MyriadMediaEngineCore6.MediaNote)

        ''' <summary>Raised when the item has no level information: a scan of its audio finds it.</summary>
        Event ScanWaveFormNeeded(ByVal sender As SmoothEditViewModel, ByVal e As EventArgs)

        ''' <summary>
        ''' Points the item at another audio file outside the library, or at none with an empty
        ''' name, and tells the views; a change the user makes also marks the item edited.
        ''' </summary>
        Public Sub SetNewExternalAudioFile(ByVal fileName As String, ByVal markEdited As Boolean)
            ' With no item, nothing changes and no event is raised, even when markEdited is True.
            If Me._MediaItem Is Nothing Then Return
            ' A Nothing name is stored as an empty string, so MediaLocation is never set to
            ' Nothing here.
            Me._MediaItem.MediaLocation = If(fileName, "")
            ' The edit mark is set before the event, so handlers already see IsEdited as True.
            If markEdited Then Me.IsEdited = True
            RaiseEvent ExternalAudioFileChanged(Me, Me._MediaItem)
        End Sub

        ''' <summary>
        ''' Cleared automatically by the IsEdited setter whenever IsEdited becomes True.
        ''' </summary>
        Private _IsNewItem As Boolean
        ''' <summary>
        ''' True = This is a new item that has not yet been committed
        ''' </summary>
        Public Property IsNewItem() As Boolean
            Get
                Return Me._IsNewItem
            End Get
            Set(value As Boolean)
                If (Not Me._IsNewItem.Equals(value)) Then
                    Me._IsNewItem = value
                    Me.NotifyPropertyChanged("IsNewItem")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Contains a reference to the Directory Database
        ''' </summary>
        Private _DirectoryDatabase As Directory6.DirectoryDatabase

#End Region

#Region "Media Item"

        ''' <summary>
        ''' Declared WithEvents so the Handles methods below follow whichever item is assigned;
        ''' assigning a new item detaches the handlers from the old one.
        ''' </summary>
        Private WithEvents _MediaItem As MyriadMediaEngineCore6.MediaItem
        ''' <summary>
        ''' Contains the media item that the smooth edit is to play and save
        ''' </summary>
        Public Property MediaItem() As MyriadMediaEngineCore6.MediaItem
            Get
                Return Me._MediaItem
            End Get
            Set(value As MyriadMediaEngineCore6.MediaItem)
                ' The body runs only when the item differs or none is held. Reassigning the same
                ' item does not re-run the gain and stream parsing below.
                If (Me._MediaItem Is Nothing OrElse Not Me._MediaItem.Equals(value)) Then
                    Me._MediaItem = value
                    Me.NotifyPropertyChanged("MediaItem")
                    ' These computed properties depend on the item, so they are announced here;
                    ' they have no backing fields of their own.
                    Me.NotifyPropertyChanged("TimeStretchAllowed")
                    Me.NotifyPropertyChanged("ContentTypeHasMediaTimings")
                    Me.NotifyPropertyChanged("ContentTypeIsFileBased")
                    Me.NotifyPropertyChanged("ContentTypeIsFullyEditableAudio")

                    '
                    ' Keep BoundItemMediaId in sync with value in MediaItem
                    '
                    Me.BoundItemMediaId = If(Me._MediaItem Is Nothing, 0, Me._MediaItem.BoundItemMediaId)
                    ___BRDebug.Append("About to update MediaItemPerStationDetails Media Item Objects " & Me._MediaItem?.ToString(), DebugMode.Standard, DebugIndent.None)
                    ' Every per-station details object receives the same item reference, so their
                    ' edits all act on this one item.
                    If (Me._MediaItemPerStationDetails IsNot Nothing) Then
                        ___BRDebug.Append("Updating MediaItemPerStationDetails Media Item Objects", DebugMode.Standard, DebugIndent.None)
                        For Each Item In Me._MediaItemPerStationDetails
                            Item.MediaItem = Me._MediaItem
                        Next
                    End If

                    ___BRDebug.Append("Checking Selected Station " & Me.SelectedStation?.ToString(), DebugMode.Standard, DebugIndent.None)
                    ' A station is picked only when none is selected.
                    ' ReadAllStationsAndAttributesAsync resets SelectedStation to Nothing, so an
                    ' item assigned after a station read gets the entry for AttributesStationId,
                    ' else the first entry, else Nothing when no details exist.
                    If (Me.SelectedStation Is Nothing) Then
                        ___BRDebug.Append("Finding Station to select", DebugMode.Standard, DebugIndent.None)
                        Me.SelectedStation = If(Me.MediaItemPerStationDetails?.FirstOrDefault(Function(s) s.StationInfoViewModel.Model.StationId = Me.AttributesStationId),
                            Me.MediaItemPerStationDetails?.FirstOrDefault())
                    End If

                    ' With no item, the gain and stream values keep whatever the previous item
                    ' left.
                    If (Me._MediaItem IsNot Nothing) Then

                        ' determine default custom play-gain
                        If (Me._MediaItem.Levels Is Nothing OrElse Not Me._MediaItem.Levels.CustomGaindB.HasValue) Then
                            Me.UseCustomPlayGain = False
                            Me.CustomPlayGain = 0
                        Else
                            Me.UseCustomPlayGain = True
                            Me.CustomPlayGain = CSng(Me._MediaItem.Levels.CustomGaindB.Value)
                        End If
                        ' Called explicitly because the gain setters refresh the indicators only
                        ' when their value changes. A new item whose gain equals the old one would
                        ' otherwise keep the old item's summary and limits.
                        Me.UpdatePlayGainIndicators()


                        Select Case Me._MediaItem.ContentType
                            ' Internet items keep their URL, retries and delay in MediaLocation;
                            ' the branch below turns that text back into the stream properties.
                            Case MyriadCore6.MediaContentTypesEnum.InternetOnDemand, MyriadCore6.MediaContentTypesEnum.InternetLiveStream 'Internet or stream file

                                ' A location containing "{" is taken as a MediaItemStreamLocation
                                ' serialized by UpdateStreamLocation. A location without one is
                                ' used as a plain URL with 5 retries and a 10 second delay. A
                                ' Nothing location compares as not greater than "" and takes the
                                ' plain branch.
                                If (Me._MediaItem.MediaLocation > "" AndAlso Me._MediaItem.MediaLocation.IndexOf("{", System.StringComparison.InvariantCultureIgnoreCase) >= 0) Then

                                    ' Extract the stream URL from the media item
                                    Try
                                        ' A parse failure, or a location with no URL, is logged and
                                        ' URL, retries and delay fall back to the plain-string values.
                                        Dim Stream As MyriadMediaEngineCore6.MediaItemStreamLocation = Newtonsoft.Json.JsonConvert.DeserializeObject(Of MyriadMediaEngineCore6.MediaItemStreamLocation)(Me._MediaItem.MediaLocation)
                                        If (Stream IsNot Nothing) Then
                                            ' A "contact:" URL, such as "contact:12" written by
                                            ' UpdateStreamLocation, refers to a contact's stream.
                                            ' Its number is matched against ContactReference in
                                            ' UserStreamInfos.
                                            If (Stream.Url.StartsWith("contact:", StringComparison.InvariantCultureIgnoreCase)) Then
                                                ' The IsUserStream setter marks the item edited on
                                                ' any change, even while IsLoading is True.
                                                Me.IsUserStream = True
                                                Try
                                                    ' A number that fails to convert, or a
                                                    ' UserStreamInfos list that was never loaded, lands
                                                    ' in the Catch and clears the selection. An unknown
                                                    ' number gives Nothing from FirstOrDefault.
                                                    Dim ContactId = System.Convert.ToInt32(GetStringSection2(Stream.Url, "contact", ":", False, " ", True))
                                                    ' Selecting a contact re-serializes MediaLocation at
                                                    ' once, using the retries and delay still held from
                                                    ' before. The two assignments below rewrite it again
                                                    ' when those values differ.
                                                    Me.SelectedUserStreamInfo = Me.UserStreamInfos.Where(Function(contact) contact.ContactReference = ContactId).FirstOrDefault
                                                Catch Ex As Exception
                                                    Me.SelectedUserStreamInfo = Nothing
                                                End Try
                                            Else
                                                Me.IsUserStream = False
                                                ' For internet content, the StreamURL setter
                                                ' re-serializes the location when this URL differs
                                                ' from the one held.
                                                Me.StreamURL = Stream.Url
                                            End If
                                            ' As with the URL, each of these setters rewrites
                                            ' MediaLocation when its value changes.
                                            Me.MaxStreamRetries = Stream.MaxRetries
                                            Me.StreamConnectRetryDelay = Stream.ConnectRetryDelay
                                        End If
                                    Catch Ex As Exception
                                        ' Falls back to treating the whole location text as the
                                        ' URL, so the edit box shows what was stored.
                                        ___BRDebug.Append("Unable to read stream location: " & Ex.Message, DebugMode.Standard, DebugIndent.None)
                                        Me.IsUserStream = False
                                        Me.StreamURL = Me._MediaItem.MediaLocation
                                        Me.MaxStreamRetries = 5
                                        Me.StreamConnectRetryDelay = TimeSpan.FromSeconds(10)
                                    End Try
                                Else
                                    ' Because the item is internet content, a URL that differs
                                    ' from the one held makes the StreamURL setter rewrite
                                    ' MediaLocation as JSON. A plain location is therefore stored
                                    ' in the serialized form from then on.
                                    Me.StreamURL = Me._MediaItem.MediaLocation
                                    Me.MaxStreamRetries = 5
                                    Me.StreamConnectRetryDelay = TimeSpan.FromSeconds(10)
                                End If
                                ' Set the maximum duration for the streaming per the media length
                                Me.MaxStreamDuration = Max(Me._MediaItem.MediaLength.Length, TimeSpan.Zero)

                            Case Else

                                ' For other content types, only a new item (MediaId 0) resets the
                                ' stream fields. Their setters do not touch a non-internet item,
                                ' so only the held values change.
                                If (Me._MediaItem.MediaId = 0) Then
                                    Me.StreamURL = ""
                                    Me.MaxStreamDuration = TimeSpan.FromMinutes(5)
                                End If

                        End Select

                    End If

                End If
            End Set
        End Property
        ''' <summary>
        ''' Title, artist and timing changes, and any unlisted name, only mark the item edited
        ''' outside loading. ItemType also raises ItemTypeChanged, and ContentType refreshes the
        ''' three derived flags first. ImageLocations is the only name that leaves IsEdited alone.
        ''' </summary>
        Private Sub _MediaItem_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles _MediaItem.PropertyChanged
            ' Listen for property changed events to force an update to the ContentType-related variables
            Select Case e.PropertyName
                ' These names need no extra action; listing them keeps them out of Case Else and
                ' shows they are expected.
                Case "ItemTitle", "Artists", "Intro", "Hook", "Loops", "Extro"

                Case "ItemType"
                    ' The event is raised even during loading; only the edit mark below depends on
                    ' IsLoading.
                    RaiseEvent ItemTypeChanged(Me, EventArgs.Empty)

                Case "ContentType"
                    ' The derived flags read ContentType directly, so they must be announced
                    ' whenever it changes.
                    Me.NotifyPropertyChanged("ContentTypeHasMediaTimings")
                    Me.NotifyPropertyChanged("ContentTypeIsFileBased")
                    Me.NotifyPropertyChanged("ContentTypeIsFullyEditableAudio")

                Case "ImageLocations"
                    Exit Sub
                Case Else
            End Select
            If (Not Me.IsLoading) Then
                Me.IsEdited = True
            End If
        End Sub
        Private Sub _MediaItem_NotesPropertyChanged(sender As Object, e As System.Collections.Specialized.NotifyCollectionChangedEventArgs) Handles _MediaItem.NotesPropertyChanged
            ' Only Add actions raise NoteAdded. Removals, replacements and resets raise nothing
            ' and do not mark the item edited.
            If e.Action = System.Collections.Specialized.NotifyCollectionChangedAction.Add AndAlso e.NewItems IsNot Nothing Then
                ' OfType skips any added entry that is not a MediaNote.
                For Each Note In e.NewItems.OfType(Of MyriadMediaEngineCore6.MediaNote)
                    RaiseEvent NoteAdded(Me, Note)
                Next
            End If
        End Sub
        Private Sub _MediaItem_CopyrightPropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles _MediaItem.CopyrightPropertyChanged
            If (Not Me.IsLoading) Then
                Me.IsEdited = True
            End If
        End Sub

        ''' <summary>
        ''' Mirrors the item's BoundItemMediaId. The MediaItem setter copies the item's value in,
        ''' and this setter writes changes back out.
        ''' </summary>
        Private _BoundItemMediaId As Integer
        ''' <summary>
        ''' Contains the ID of a media item that this media item is bound to during playout
        ''' </summary>
        Public Property BoundItemMediaId() As Integer
            Get
                Return Me._BoundItemMediaId
            End Get
            Set(value As Integer)
                If (Not Me._BoundItemMediaId.Equals(value)) Then
                    Me._BoundItemMediaId = value
                    ' Writing back keeps the item and the view model in step when the user picks a
                    ' different bound item.
                    If (Me._MediaItem IsNot Nothing) Then
                        Me._MediaItem.BoundItemMediaId = value
                    End If

                    '
                    ' Force the bound item caption to be updated
                    '
                    Me.BoundItemCaption = Me._MyriadDatabase?.Media?.ReadItem(value, True)?.Summary
                    Me.NotifyPropertyChanged("BoundItemMediaId")
                End If
            End Set
        End Property

        Private _BoundItemCaption As String
        ''' <summary>
        ''' Contains the summary caption for the media item to which this media item is bound
        ''' </summary>
        Public Property BoundItemCaption() As String
            Get
                Return Me._BoundItemCaption
            End Get
            Set(value As String)
                ' A Nothing caption always re-assigns and raises, so clearing an already empty
                ' caption still notifies.
                If (Me._BoundItemCaption Is Nothing OrElse Not Me._BoundItemCaption.Equals(value)) Then
                    Me._BoundItemCaption = value
                    Me.NotifyPropertyChanged("BoundItemCaption")
                End If
            End Set
        End Property

        ''' <summary>
        ''' True=Time-Stretch is allowed for this media item
        ''' </summary>
        Public Property TimeStretchAllowed() As Boolean
            Get
                ' Reads True only for the LiveTime option. Any other stored option reads False and
                ' becomes Disabled if False is set.
                Return (Me._MediaItem IsNot Nothing AndAlso Me._MediaItem.TimeStretchOption = MyriadMediaEngineCore6.MediaItemTimeStretchOptions.LiveTime)
            End Get
            Set(value As Boolean)
                ' The setter raises no notification of its own; the MediaItem setter announces
                ' this property when the item changes.
                If (Me._MediaItem IsNot Nothing) Then
                    Me._MediaItem.TimeStretchOption = If(value, MyriadMediaEngineCore6.MediaItemTimeStretchOptions.LiveTime, MyriadMediaEngineCore6.MediaItemTimeStretchOptions.Disabled)
                End If
            End Set
        End Property

        ''' <summary>
        ''' True = The content type supports media timings (intro, extro)
        ''' </summary>
        Public ReadOnly Property ContentTypeHasMediaTimings() As Boolean
            Get
                If (Me._MediaItem Is Nothing) Then
                    Return False
                Else
                    ' File-based and internet content carry intro and extro timings; every other
                    ' type reports False.
                    Select Case Me._MediaItem.ContentType
                        Case MyriadCore6.MediaContentTypesEnum.CanMoveFiles, MyriadCore6.MediaContentTypesEnum.LocalCopyFromServer, MyriadCore6.MediaContentTypesEnum.InternetOnDemand, MyriadCore6.MediaContentTypesEnum.InternetLiveStream
                            Return True
                        Case Else
                            Return False
                    End Select
                End If
            End Get
        End Property

        ''' <summary>
        ''' True = The content type is file-based
        ''' </summary>
        Public ReadOnly Property ContentTypeIsFileBased() As Boolean
            Get
                If (Me._MediaItem Is Nothing) Then
                    Return False
                Else
                    ' Only the two file-based types count; ContentTypeIsFullyEditableAudio builds
                    ' on this.
                    Select Case Me._MediaItem.ContentType
                        Case MyriadCore6.MediaContentTypesEnum.CanMoveFiles, MyriadCore6.MediaContentTypesEnum.LocalCopyFromServer
                            Return True
                        Case Else
                            Return False
                    End Select
                End If
            End Get
        End Property

#Region "Stream Location Info"

        ''' <summary>
        ''' For internet content the setter re-serializes MediaLocation from this URL. For other
        ''' types the value is only held, for example the empty string a new item gets.
        ''' </summary>
        Private _StreamURL As String
        ''' <summary>
        ''' Contains the stream URL for internet or streaming content
        ''' </summary>
        Public Property StreamURL() As String
            Get
                Return Me._StreamURL
            End Get
            Set(value As String)
                If (Me._StreamURL Is Nothing OrElse Not Me._StreamURL.Equals(value)) Then
                    Me._StreamURL = value

                    ' The location is rewritten before PropertyChanged is raised, so handlers see
                    ' the item already updated.
                    If (Me._MediaItem IsNot Nothing) Then
                        Select Case Me._MediaItem.ContentType
                            Case MyriadCore6.MediaContentTypesEnum.InternetLiveStream, MyriadCore6.MediaContentTypesEnum.InternetOnDemand 'internet or stream file
                                ' Contact User's Supplied Stream - need to build the media item stream loation
                                Me.UpdateStreamLocation()
                            Case Else

                        End Select
                    End If
                    Me.NotifyPropertyChanged("StreamURL")
                End If
            End Set
        End Property

        ''' <summary>
        ''' This setter does not rewrite the location. The switch takes effect in MediaLocation at
        ''' the next change to the URL, the contact, the retries or the delay.
        ''' </summary>
        Private _IsUserStream As Boolean
        ''' <summary>
        ''' True = The stream is a user supplied stream
        ''' </summary>
        Public Property IsUserStream As Boolean
            Get
                Return Me._IsUserStream
            End Get
            Set(value As Boolean)
                If (Not Me._IsUserStream.Equals(value)) Then
                    Me._IsUserStream = value
                    Me.IsEdited = True
                    Me.NotifyPropertyChanged("IsUserStream")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Filled by SetDirectoryDatabaseAsync. The MediaItem setter searches it for "contact:"
        ''' URLs, so it should be loaded before the item is assigned.
        ''' </summary>
        Private _UserStreamInfos As List(Of Directory6.ContactUrlStreamInfo)
        ''' <summary>
        ''' Contains a list of all contacts and their Stream URLs for contacts with a stream URL set
        ''' </summary>
        Public Property UserStreamInfos() As List(Of Directory6.ContactUrlStreamInfo)
            Get
                Return Me._UserStreamInfos
            End Get
            Set(value As List(Of Directory6.ContactUrlStreamInfo))
                If (Me._UserStreamInfos Is Nothing OrElse Not Me._UserStreamInfos.Equals(value)) Then
                    Me._UserStreamInfos = value
                    Me.NotifyPropertyChanged("UserStreamInfos")
                End If
            End Set
        End Property

        ''' <summary>
        ''' The contact whose ContactReference UpdateStreamLocation writes into a "contact:" URL
        ''' while IsUserStream is True.
        ''' </summary>
        Private _SelectedUserStreamInfo As Directory6.ContactUrlStreamInfo
        ''' <summary>
        ''' Contains the currently selected user stream information
        ''' </summary>
        Public Property SelectedUserStreamInfo() As Directory6.ContactUrlStreamInfo
            Get
                Return Me._SelectedUserStreamInfo
            End Get
            Set(value As Directory6.ContactUrlStreamInfo)
                ' Unlike the other stream setters, this one calls UpdateStreamLocation whatever
                ' the content type, whenever an item is held.
                If (Me._SelectedUserStreamInfo Is Nothing OrElse Not Me._SelectedUserStreamInfo.Equals(value)) Then
                    Me._SelectedUserStreamInfo = value
                    ' Set the MediaItemStreamInfo with the user stream
                    Me.UpdateStreamLocation()
                    Me.NotifyPropertyChanged("SelectedUserStreamInfo")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Builds the location from the held values. With IsUserStream True and ContactReference
        ''' 12, the Url is "contact:12"; with no contact selected it is "contact:". Otherwise the
        ''' Url is the held StreamURL. It is then serialized with Newtonsoft.Json into
        ''' MediaLocation, and the MediaItem setter reads that same form back.
        ''' </summary>
        Private Sub UpdateStreamLocation()
            If (Me._MediaItem IsNot Nothing) Then
                Dim StreamUrl As String = Me._StreamURL

                If (Me.IsUserStream) Then
                    StreamUrl = "contact:" & Me.SelectedUserStreamInfo?.ContactReference
                End If
                Dim StreamInfo As New MyriadMediaEngineCore6.MediaItemStreamLocation With {
                                    .Url = StreamUrl,
                                .MaxRetries = Me.MaxStreamRetries,
                                .ConnectRetryDelay = Me.StreamConnectRetryDelay}
                Me._MediaItem.MediaLocation = Newtonsoft.Json.JsonConvert.SerializeObject(StreamInfo)
            End If
        End Sub

        ''' <summary>
        ''' Starts at five minutes; the MediaItem setter replaces it from the media length for
        ''' internet content.
        ''' </summary>
        Private _MaxStreamDuration As TimeSpan = TimeSpan.FromMinutes(5)
        ''' <summary>
        ''' Gets/sets the maximum stream duration
        ''' </summary>
        Public Property MaxStreamDuration As TimeSpan
            Get
                Return Me._MaxStreamDuration
            End Get
            Set(value As TimeSpan)
                If (Not Me._MaxStreamDuration.Equals(value)) Then
                    Me._MaxStreamDuration = value

                    If (Me._MediaItem IsNot Nothing) Then
                        Select Case Me._MediaItem.ContentType
                            Case MyriadCore6.MediaContentTypesEnum.InternetLiveStream, MyriadCore6.MediaContentTypesEnum.InternetOnDemand 'internet or stream file
                                ' For example, 30 minutes sets TotalLength to 30:00 and
                                ' MediaLength to 0–30:00. Outside loading, Extro becomes a
                                ' zero-length point at 30:00.
                                Me._MediaItem.TotalLength = value
                                Me._MediaItem.MediaLength.SetStartAndEnd(TimeSpan.Zero, value)
                                ' During loading the stored Extro is kept, so opening an item does
                                ' not move its timings.
                                If (Not Me._IsLoading) Then

                                    Me._MediaItem.Extro.SetStartAndEnd(value, value)
                                End If
                            Case Else
                        End Select
                    End If

                    Me.NotifyPropertyChanged("MaxStreamDuration")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Starts at zero. Loading a plain-string location sets it to 10 seconds instead.
        ''' </summary>
        Private _StreamConnectRetryDelay As TimeSpan = TimeSpan.FromSeconds(0)
        ''' <summary>
        ''' Contains the initial period to wait before retrying a stream connection (defaults to zero (immediate))
        ''' </summary>
        Public Property StreamConnectRetryDelay As TimeSpan
            Get
                Return Me._StreamConnectRetryDelay
            End Get
            Set(value As TimeSpan)
                If (Not Me._StreamConnectRetryDelay.Equals(value)) Then
                    Me._StreamConnectRetryDelay = value

                    If (Me._MediaItem IsNot Nothing) Then
                        Select Case Me._MediaItem.ContentType
                            Case MyriadCore6.MediaContentTypesEnum.InternetLiveStream, MyriadCore6.MediaContentTypesEnum.InternetOnDemand 'internet or stream file
                                Me.UpdateStreamLocation()
                            Case Else
                        End Select
                    End If

                    Me.NotifyPropertyChanged("StreamConnectRetryDelay")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Starts at 10. Loading a plain-string location sets it to 5 instead.
        ''' </summary>
        Private _MaxStreamRetries As Integer = 10
        ''' <summary>
        ''' Contains the maximum number of times that the stream (download/connect) will be retried before it is determined to have failed)
        ''' </summary>
        Public Property MaxStreamRetries As Integer
            Get
                Return Me._MaxStreamRetries
            End Get
            Set(value As Integer)
                If (Not Me._MaxStreamRetries.Equals(value)) Then
                    Me._MaxStreamRetries = value

                    If (Me._MediaItem IsNot Nothing) Then
                        Select Case Me._MediaItem.ContentType
                            Case MyriadCore6.MediaContentTypesEnum.InternetLiveStream, MyriadCore6.MediaContentTypesEnum.InternetOnDemand 'internet or stream file
                                Me.UpdateStreamLocation()
                            Case Else
                        End Select
                    End If

                    Me.NotifyPropertyChanged("MaxStreamRetries")
                End If
            End Set
        End Property

#End Region

#Region "Volume Level Info"


        ''' <summary>
        ''' Changing this does not touch the item's stored levels; UpdateLevelsFromPlayGain writes
        ''' the gain back to the item.
        ''' </summary>
        Private _UseCustomPlayGain As Boolean
        ''' <summary>
        ''' True = Use the custom play-gain when playing out this item. False = leave gain unchanged
        ''' </summary>
        Public Property UseCustomPlayGain() As Boolean
            Get
                Return Me._UseCustomPlayGain
            End Get
            Set(value As Boolean)
                ' Both gain setters refresh indicators only when the value changes, and mark the
                ' item edited only when it changes outside loading.
                If (Not Me._UseCustomPlayGain.Equals(value)) Then
                    Me._UseCustomPlayGain = value
                    If (Not Me.IsLoading) Then
                        Me.IsEdited = True
                    End If
                    Me.UpdatePlayGainIndicators()
                    Me.NotifyPropertyChanged("UseCustomPlayGain")
                End If
            End Set
        End Property

        ''' <summary>
        ''' In decibels. UpdatePlayGainIndicators compares it with the item's peak level to set
        ''' CustomPlayGainIsAtMax and the waveform scale.
        ''' </summary>
        Private _CustomPlayGain As Single = 0
        ''' <summary>
        ''' Custom Play-gain for this media item (overriding the player defaults)
        ''' </summary>
        Public Property CustomPlayGain() As Single
            Get
                Return Me._CustomPlayGain
            End Get
            Set(value As Single)
                If (Not Me._CustomPlayGain.Equals(value)) Then
                    Me._CustomPlayGain = value
                    If (Not Me.IsLoading) Then
                        Me.IsEdited = True
                    End If
                    Me.UpdatePlayGainIndicators()
                    Me.NotifyPropertyChanged("CustomPlayGain")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Set only by UpdatePlayGainIndicators. Nothing here clamps CustomPlayGain to it.
        ''' </summary>
        Private _MaxCustomPlayGain As Single = 99
        ''' <summary>
        ''' The maximum permissable custom play-gain level calculated from the volume levels (99 if unknown)
        ''' </summary>
        Public Property MaxCustomPlayGain() As Single
            Get
                Return Me._MaxCustomPlayGain
            End Get
            Set(value As Single)
                If (Not Me._MaxCustomPlayGain.Equals(value)) Then
                    Me._MaxCustomPlayGain = value
                    Me.NotifyPropertyChanged("MaxCustomPlayGain")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Matches the text that UpdatePlayGainIndicators uses when there is no levels summary.
        ''' </summary>
        Private _VolumeLevelsSummary As String = "No level information available"
        ''' <summary>
        ''' Summary of volume levels (e.g. "Left peak: -3.1dB, Right peak: -3.0dB")
        ''' </summary>
        Public Property VolumeLevelsSummary As String
            Get
                Return Me._VolumeLevelsSummary
            End Get
            Set(value As String)
                If (Me._VolumeLevelsSummary Is Nothing OrElse Not Me._VolumeLevelsSummary.Equals(value)) Then
                    Me._VolumeLevelsSummary = value
                    Me.NotifyPropertyChanged("VolumeLevelsSummary")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Update the levels in the media item based on the custom full-scale playgain level
        ''' </summary>
        Public Sub UpdateLevelsFromPlayGain()
            ' Writes the gain rounded to one decimal, so 3.27 is stored as 3.3. Levels are created
            ' when missing. When custom gain is off, CustomGaindB is cleared but the Levels object
            ' is kept. This does not set IsEdited.
            If (Me._MediaItem IsNot Nothing) Then
                Dim Level = Me._MediaItem
                If (Me.UseCustomPlayGain) Then
                    If (Level.Levels Is Nothing) Then
                        Level.Levels = New MyriadMediaEngineCore6.MediaItemLevels
                    End If
                    Level.Levels.CustomGaindB = Math.Round(CDbl(Me.CustomPlayGain), 1)
                Else
                    If (Level.Levels IsNot Nothing) Then
                        Level.Levels.CustomGaindB = Nothing
                    End If
                End If
                Level = Nothing
                Me.UpdatePlayGainIndicators()
            End If
        End Sub

        ''' <summary>
        ''' Update the levels graph and volume levels summary based on the maximum detected level in the media item and the custom play-gain
        ''' </summary>
        Public Sub UpdatePlayGainIndicators()

            ' work out the summary value
            If (Me._MediaItem?.Levels?.LevelsSummary IsNot Nothing) Then
                ' Numbers use default formatting, so the text follows the current culture.
                Me.VolumeLevelsSummary = String.Format("Left peak: {0}dB, Right peak: {1}dB", Me._MediaItem.Levels.LevelsSummary.LeftMaxdB, Me._MediaItem.Levels.LevelsSummary.RightMaxdB)
                ' The limit is the headroom above the loudest peak, capped at 99. A peak of -3.1
                ' dB allows 3.1, and a peak of -120 dB would give 120, which is capped to 99.
                Me.MaxCustomPlayGain = Math.Min(+99, -Me._MediaItem.Levels.LevelsSummary.GetMaxLeveldB)
            Else
                Me.VolumeLevelsSummary = "No level information available"
                ' Raised on every refresh of an item without a levels summary, including each gain
                ' change, so handlers may be asked to scan more than once.
                If (Me._MediaItem IsNot Nothing) Then RaiseEvent ScanWaveFormNeeded(Me, EventArgs.Empty)
                Me.MaxCustomPlayGain = +99
            End If

            If (Me.UseCustomPlayGain) Then
                ' work out whether the custom play gain exceeds the Level
                If (Me._MediaItem?.Levels?.LevelsSummary IsNot Nothing) Then
                    ' The gain counts as at maximum once the peak plus the gain exceeds -0.1 dB. A
                    ' peak of -3.1 with a gain of 2.0 gives -1.1, which is False; a gain of 3.5
                    ' gives 0.4, which is True.
                    If (Me._MediaItem.Levels.LevelsSummary.GetMaxLeveldB + Me.CustomPlayGain > -0.1) Then
                        Me.CustomPlayGainIsAtMax = True
                    Else
                        Me.CustomPlayGainIsAtMax = False
                    End If
                Else
                    Me.CustomPlayGainIsAtMax = False
                End If

                ' The gain's percentage from the multimedia API is divided by 100 and rounded to
                ' two decimals, so the waveform is drawn at the level playout would give. Without
                ' a custom gain, the scale stays 1.
                Dim PctScaleFactor As Double = Math.Round(GaldeLio.Multimedia6.MultimediaApi.ConvertDecibelsToPercentage(CDbl(Me.CustomPlayGain)) / 100, 2)
                Me.WaveformDisplayScaleFactor = PctScaleFactor
            Else
                Me.CustomPlayGainIsAtMax = False
                Me.WaveformDisplayScaleFactor = 1
            End If


        End Sub

        ''' <summary>
        ''' Updated only by UpdatePlayGainIndicators.
        ''' </summary>
        Private _CustomPlayGainIsAtMax As Boolean
        ''' <summary>
        ''' True = adding the custom play gain would result in a peak level in excess of the permissable threshold being exceeded
        ''' </summary>
        Public Property CustomPlayGainIsAtMax() As Boolean
            Get
                Return Me._CustomPlayGainIsAtMax
            End Get
            Set(value As Boolean)
                If (Not Me._CustomPlayGainIsAtMax.Equals(value)) Then
                    Me._CustomPlayGainIsAtMax = value
                    Me.NotifyPropertyChanged("CustomPlayGainIsAtMax")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Read by the waveform display, where 1 leaves the samples unscaled.
        ''' </summary>
        Private _WaveformDisplayScaleFactor As Double = 1
        ''' <summary>
        ''' Scaling factor to apply to the waveform display values (1 = no change)
        ''' </summary>
        Public Property WaveformDisplayScaleFactor() As Double
            Get
                Return Me._WaveformDisplayScaleFactor
            End Get
            Set(value As Double)
                If (Not Me._WaveformDisplayScaleFactor.Equals(value)) Then
                    Me._WaveformDisplayScaleFactor = value
                    Me.NotifyPropertyChanged("WaveformDisplayScaleFactor")
                End If
            End Set
        End Property

#End Region


#End Region

        ''' <summary>
        ''' Filled by ReadAllStationsAndAttributesAsync and exposed through StationsWithAttributes,
        ''' which never returns Nothing.
        ''' </summary>
        Private _StationsWithAttributes As List(Of StationInfoViewModel)

        ''' <summary>
        ''' One entry per station that can be edited, each holding the same media item reference
        ''' assigned by the MediaItem setter.
        ''' </summary>
        Private _MediaItemPerStationDetails As Collections.ObjectModel.ObservableCollection(Of MediaItemPerStationDetails)
        Public Property MediaItemPerStationDetails() As Collections.ObjectModel.ObservableCollection(Of MediaItemPerStationDetails)
            Get
                Return Me._MediaItemPerStationDetails
            End Get
            Set(value As Collections.ObjectModel.ObservableCollection(Of MediaItemPerStationDetails))
                If (Me._MediaItemPerStationDetails Is Nothing OrElse Not Me._MediaItemPerStationDetails.Equals(value)) Then
                    Me._MediaItemPerStationDetails = value
                    Me.NotifyPropertyChanged("MediaItemPerStationDetails")
                End If
            End Set
        End Property

        Private _SelectedStationId As Integer
        Private _SelectedStation As MediaItemPerStationDetails
        ''' <summary>
        ''' SelectedStation feeds GetSelectedStationId, which falls back to StationId when it is
        ''' Nothing.
        ''' </summary>
        Public Property SelectedStation() As MediaItemPerStationDetails
            Get
                Return Me._SelectedStation
            End Get
            Set(value As MediaItemPerStationDetails)
                ___BRDebug.Append("Settings Selected Station " & value?.ToString, DebugMode.Standard, DebugIndent.None)
                ' Assigning Nothing while a station is selected clears it and raises, as
                ' ReadAllStationsAndAttributesAsync relies on.
                If (Me._SelectedStation Is Nothing OrElse Not Me._SelectedStation.Equals(value)) Then
                    Me._SelectedStation = value

                    Me.NotifyPropertyChanged("SelectedStation")
                End If
            End Set
        End Property


        ''' <summary>
        ''' Wired into each per-station details object. Only True is passed on, so clearing a
        ''' station's edit flag never clears the view model's.
        ''' </summary>
        Private Sub IsEditedCallback(ByVal sender As MediaItemPerStationDetails, ByVal isEdited As Boolean)
            If (isEdited) Then
                Me.IsEdited = True
            End If
        End Sub

        Private _AllStationsAttributes As List(Of MyriadMediaEngineCore6.StationAttribute)
        ''' <summary>
        ''' Refreshes only the cached attribute list, reading Normal attributes; the per-station
        ''' details built earlier keep their own lists.
        ''' </summary>
        Public Sub ReadAllStationsAttributes()
            Me._AllStationsAttributes = Me._MyriadDatabase.ReadStationAttributes(-1, -1, MyriadMediaEngineCore6.AttributeTypeInfo.AttributesTypeEnum.Normal, False)
        End Sub

        ''' <summary>
        ''' Reads the attribute cache and stations, then builds one details object per station. The
        ''' enabler codes are awaited one station at a time. If no stations are returned, only the
        ''' attribute cache changes. The new details hold no media item until MediaItem is next
        ''' assigned with a different item.
        ''' </summary>
        Public Async Function ReadAllStationsAndAttributesAsync(silentMode As Boolean) As Task
            Me._AllStationsAttributes = Me._MyriadDatabase.ReadStationAttributes(-1, -1, -1, False)

            Dim Stations = Me._MyriadDatabase.ReadStationInfos(Nothing, True, silentMode)
            If (Stations IsNot Nothing) Then
                ' Filter stations which can be set for music and Timed Event
                Stations = Stations.Where(Function(s) s.StationType = StationInfo.StationTypeEnum.RadioStation OrElse s.StationType = StationInfo.StationTypeEnum.SpaceSimulator).ToList
                ' exclude backup stations from the list
                Stations = Stations.Where(Function(s) s.StationId = 0 OrElse Not s.ParentStationId.HasValue).ToList
                ' Each station gets its view model with its logo file, and the enabler codes are
                ' added next.
                Dim StationsWithAttributes As New List(Of StationInfoViewModel)
                StationsWithAttributes.AddRange(Stations.Select(Function(i) New StationInfoViewModel With {.Model = i, .StationLogoFilename = Me._MyriadDatabase.GetStationLogoFilename(i.StationId)}))

                ' Read the enabler codes
                For Each s In StationsWithAttributes
                    ' Sequential awaits keep the reads in station order and finish them before the
                    ' list is published.
                    s.EnablerCodeInfo = Await Me._MyriadDatabase.ReadStationEnablerCodeAsync(s.Model.StationId, False, False, True)
                Next s
                Me._StationsWithAttributes = StationsWithAttributes

                Dim MediaItemPerStationDetailsList As New List(Of MediaItemPerStationDetails)
                For Each Station In Me._StationsWithAttributes
                    ' IsLoading stays True while settings and attributes are assigned, so setup is
                    ' not reported as an edit through the callback. Attributes are ordered by
                    ' type, then number.
                    Dim MediaItemPer As New MediaItemPerStationDetails(Me._MyriadDatabase.DatabaseSettings.Media.SortAttributesAlphabetically) With {.IsLoading = True, .StationInfoViewModel = Station, .IsEditedChangedFunction = AddressOf Me.IsEditedCallback}
                    MediaItemPer.StationSettings = Me._MyriadDatabase.GetStationSettings(Station.Model.StationId, False)
                    MediaItemPer.AllStationAttributes = (From a In Me._AllStationsAttributes
                                                         Where a.StationId = Station.Model.StationId
                                                         Order By a.AttributeType, a.AttributeNumber).ToList
                    ' Cleared only after setup, so later changes by the user do mark the item
                    ' edited.
                    MediaItemPer.IsLoading = False
                    MediaItemPerStationDetailsList.Add(MediaItemPer)
                Next

                ' The old collection is emptied in place before being replaced, so anything still
                ' bound to it sees no entries.
                Me._MediaItemPerStationDetails?.Clear()
                Me.MediaItemPerStationDetails = New System.Collections.ObjectModel.ObservableCollection(Of MediaItemPerStationDetails)(MediaItemPerStationDetailsList)
                ' Resetting the selection lets the next MediaItem assignment choose the station
                ' for AttributesStationId.
                Me.SelectedStation = Nothing
            End If
        End Function

        ''' <summary>
        ''' Set or change the direcotry database 
        ''' </summary>
        ''' <param name="database"></param>
        Public Async Function SetDirectoryDatabaseAsync(ByVal database As Directory6.DirectoryDatabase) As Task
            ' A Nothing database leaves the previous directory and user stream list unchanged.
            If (database IsNot Nothing) Then
                Me._DirectoryDatabase = database
                ' Get the list of contacts with stream URL's
                Dim StreamResult = Await Me._DirectoryDatabase.ReadContactsWithStreamUrlAsync()
                ' A failed or empty read keeps the previous UserStreamInfos, so contact lookups go
                ' on using the old list.
                If (StreamResult?.Result IsNot Nothing) Then
                    Me.UserStreamInfos = StreamResult?.Result
                End If
            End If
        End Function


        ''' <summary>
        ''' Passed in by LoadInformationAsync; the setter follows the same change-only rule as the
        ''' other reference properties.
        ''' </summary>
        Private _CurrentUser As MyriadUser
        ''' <summary>
        ''' The user editing the item: browsers and import prompts open with their preferences
        ''' </summary>
        Public Property CurrentUser() As MyriadUser
            Get
                Return Me._CurrentUser
            End Get
            Set(value As MyriadUser)
                If (Me._CurrentUser Is Nothing OrElse Not Me._CurrentUser.Equals(value)) Then
                    Me._CurrentUser = value
                    Me.NotifyPropertyChanged("CurrentUser")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Takes the databases and the user that the editor works with
        ''' </summary>
        Public Async Function LoadInformationAsync(ByVal database As MyriadDatabase, ByVal directoryDatabase As Directory6.DirectoryDatabase, ByVal user As MyriadUser) As Task
            ' The database and user are set before the directory read is awaited, so both are
            ' available as soon as this starts.
            Me.MyriadDatabase = database
            Me.CurrentUser = user
            Await Me.SetDirectoryDatabaseAsync(directoryDatabase)
        End Function

        ''' <summary>
        ''' This setter has no equality check: it always raises and then selects the first preset,
        ''' or Nothing when the list is empty.
        ''' </summary>
        Private _HourRestrictionsPresets As New Collections.ObjectModel.ObservableCollection(Of PresetItem)
        ''' <summary>
        ''' The saved hour restriction presets
        ''' </summary>
        Public Property HourRestrictionsPresets() As Collections.ObjectModel.ObservableCollection(Of PresetItem)
            Get
                Return Me._HourRestrictionsPresets
            End Get
            Set(value As Collections.ObjectModel.ObservableCollection(Of PresetItem))
                Me._HourRestrictionsPresets = value
                Me.NotifyPropertyChanged("HourRestrictionsPresets")
                Me.SelectedHourRestrictionPreset = value?.FirstOrDefault
            End Set
        End Property

        Private _SelectedHourRestrictionPreset As PresetItem
        Public Property SelectedHourRestrictionPreset() As PresetItem
            Get
                Return Me._SelectedHourRestrictionPreset
            End Get
            Set(value As PresetItem)
                ' Always raises, even for the same preset.
                Me._SelectedHourRestrictionPreset = value
                Me.NotifyPropertyChanged("SelectedHourRestrictionPreset")
            End Set
        End Property

        ''' <summary>
        ''' Reads the hour restriction presets; a failed read leaves the list empty.
        ''' </summary>
        Public Function LoadHourRestrictionsPresets() As Task
            ' Runs synchronously and returns a completed Task. Any exception, or a Nothing result,
            ' leaves the list empty, and the setter then selects Nothing.
            Dim PresetItems As New Collections.ObjectModel.ObservableCollection(Of PresetItem)
            Try
                Dim Result = Presets.ReadPresets(Me._MyriadDatabase, Presets.PresetTypeEnum.HourRestrictions)?.Result
                If (Result IsNot Nothing) Then
                    For Each Preset In Result
                        PresetItems.Add(Preset)
                    Next
                End If
            Catch ex As Exception
                ' Unable to read presets.
            End Try
            Me.HourRestrictionsPresets = PresetItems
            Return Task.CompletedTask
        End Function

        ''' <summary>
        ''' The stations whose details are edited, with their enabler codes
        ''' </summary>
        Public ReadOnly Property StationsWithAttributes() As List(Of StationInfoViewModel)
            Get
                ' Returns a fresh empty list before stations are read, so callers can enumerate
                ' without a null check; anything added to that list is not kept.
                Return If(Me._StationsWithAttributes, New List(Of StationInfoViewModel))
            End Get
        End Property

        ''' <summary>
        ''' The selected station's id, else the station the editor was opened for
        ''' </summary>
        Public Function GetSelectedStationId() As Integer
            ' A selected entry for station 3 gives 3; with no selection, or missing station data,
            ' the opened station's StationId is used.
            Return If(Me.SelectedStation?.StationInfoViewModel?.Model?.StationId, Me.StationId)
        End Function

        ''' <summary>
        ''' True = the editor's station has Schedule Plus (future moves) enabled
        ''' </summary>
        Public ReadOnly Property IsSchedulePlusEnabled() As Boolean
            Get
                ' Tests only the opened station, not the selected one. It stays False until
                ' stations and their enabler codes have been read.
                Return Me.StationsWithAttributes.Any(Function(s) s.Model.StationId = Me.StationId AndAlso s.EnablerCodeInfo IsNot Nothing AndAlso s.EnablerCodeInfo.SchedulePlus)
            End Get
        End Property

        Private _HasFutureMoves As Boolean
        ''' <summary>
        ''' True = the item has moves of its scheduling details planned
        ''' </summary>
        Public Property HasFutureMoves() As Boolean
            Get
                Return Me._HasFutureMoves
            End Get
            Set(value As Boolean)
                If (Not Me._HasFutureMoves.Equals(value)) Then
                    Me._HasFutureMoves = value
                    Me.NotifyPropertyChanged("HasFutureMoves")
                End If
            End Set
        End Property

        Private _ShowBigContentTypeSelector As Boolean
        ''' <summary>
        ''' True = a new item shows the large content type selector until a type is chosen
        ''' </summary>
        Public Property ShowBigContentTypeSelector() As Boolean
            Get
                Return Me._ShowBigContentTypeSelector
            End Get
            Set(value As Boolean)
                If (Not Me._ShowBigContentTypeSelector.Equals(value)) Then
                    Me._ShowBigContentTypeSelector = value
                    Me.NotifyPropertyChanged("ShowBigContentTypeSelector")
                End If
            End Set
        End Property

        ''' <summary>
        ''' True = the content is an audio file of the library, which the full editor can change
        ''' </summary>
        Public ReadOnly Property ContentTypeIsFullyEditableAudio() As Boolean
            Get
                ' With no item, nothing is editable.
                If (Me._MediaItem Is Nothing) Then Return False
                Select Case Me._MediaItem.ContentType
                    ' External files, streams and playlists are not the library's to change.
                    Case MyriadCore6.MediaContentTypesEnum.Audio, MyriadCore6.MediaContentTypesEnum.Audio_Intermediate, MyriadCore6.MediaContentTypesEnum.AudioFile
                        Return True
                    Case Else
                        ' Other types count only when file-based, so streams, internet items and
                        ' the remaining types return False.
                        Return Me.ContentTypeIsFileBased
                End Select
            End Get
        End Property

        ''' <summary>
        ''' Starts True; SetCanChangeItemType recalculates it from the item type and the station
        ''' details.
        ''' </summary>
        Private _CanChangeItemType As Boolean = True
        ''' <summary>
        ''' False = the item type is locked (an advert with advert lines on a station)
        ''' </summary>
        Public Property CanChangeItemType() As Boolean
            Get
                Return Me._CanChangeItemType
            End Get
            Set(value As Boolean)
                If (Not Me._CanChangeItemType.Equals(value)) Then
                    Me._CanChangeItemType = value
                    Me.NotifyPropertyChanged("CanChangeItemType")
                End If
            End Set
        End Property

        ''' <summary>
        ''' An advert item keeps its type while any station has advert lines for it; other items
        ''' can always change.
        ''' </summary>
        Public Sub SetCanChangeItemType()
            Dim CanChange As Boolean = True
            ' For example, an advert whose details show two advert lines on any station is locked;
            ' a music item, or an advert with no lines anywhere, can change. With no details read,
            ' it can always change.
            If (Me._MediaItem IsNot Nothing AndAlso Me._MediaItem.ItemType = MyriadCore6.MediaItemTypes.Advert AndAlso Me._MediaItemPerStationDetails IsNot Nothing) Then
                CanChange = Not Me._MediaItemPerStationDetails.Any(Function(mis) mis.AdvertLines IsNot Nothing AndAlso mis.AdvertLines.Count > 0)
            End If
            Me.CanChangeItemType = CanChange
        End Sub

        Private _MediaItemPreviewViewModel As MediaItemPreviewViewModel
        ''' <summary>
        ''' The preview of the item's title and subtitle
        ''' </summary>
        Public ReadOnly Property MediaItemPreviewViewModel() As MediaItemPreviewViewModel
            Get
                ' Created once on first read and given this view model, so it can follow the same
                ' item.
                If (Me._MediaItemPreviewViewModel Is Nothing) Then Me._MediaItemPreviewViewModel = New MediaItemPreviewViewModel(Me)
                Return Me._MediaItemPreviewViewModel
            End Get
        End Property

        ''' <summary>
        ''' Leaves everything at its defaults; callers then set the database, user and item
        ''' themselves.
        ''' </summary>
        Public Sub New()

        End Sub

        Public Sub New(database As MyriadDatabase, item As MyriadMediaEngineCore6.MediaItem)
            ' The database is set before the item so that the MediaItem setter's bound-item
            ' caption lookup can read it. Stations are not read here, so no station gets selected.
            Me.MyriadDatabase = database
            Me.MediaItem = item

        End Sub

    End Class

End Namespace
