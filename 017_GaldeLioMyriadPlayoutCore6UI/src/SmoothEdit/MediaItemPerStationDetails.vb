' The media item's scheduling, link-followed-by attributes and advert lines for one station, as the
' media editor shows and edits them (one per station in SmoothEditViewModel.MediaItemPerStationDetails).
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.Adverts
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadCore6

Namespace SmoothEdit

    Public Class MediaItemPerStationDetails
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub

        Private ReadOnly _SortAttributesAlphabetically As Boolean

        Public Sub New(sortAttributesAlphabetically As Boolean)
            _SortAttributesAlphabetically = sortAttributesAlphabetically
        End Sub

        ''' <summary>
        ''' While True, edits are not reported to IsEditedChangedFunction.
        ''' </summary>
        Public Property IsLoading As Boolean

        Public Property IsEditedChangedFunction As Action(Of MediaItemPerStationDetails, Boolean)

        Public Property StationInfoViewModel As StationInfoViewModel

        Public Property StationSettings As StationSettings

        Private _AllStationAttributes As List(Of StationAttribute)
        Public Property AllStationAttributes As List(Of StationAttribute)
            Get
                Return _AllStationAttributes
            End Get
            Set(value As List(Of StationAttribute))
                If value IsNot Nothing AndAlso _SortAttributesAlphabetically Then
                    value = value.OrderBy(Function(a) a.AttributeType).ThenBy(Function(a) a.Description).ToList
                End If
                _AllStationAttributes = value
                NotifyPropertyChanged("AllStationAttributes")
            End Set
        End Property

        Private _MediaItem As MediaItem
        ''' <summary>
        ''' Setting the item takes its scheduling for this station (created when missing) and the
        ''' attributes the link is followed by.
        ''' </summary>
        Public Property MediaItem As MediaItem
            Get
                Return _MediaItem
            End Get
            Set(value As MediaItem)
                _MediaItem = value
                If value IsNot Nothing AndAlso StationInfoViewModel?.Model IsNot Nothing Then
                    If value.ItemScheduling Is Nothing Then value.ItemScheduling = New Dictionary(Of Integer, MediaItemScheduling)
                    MediaItemScheduling = value.GetScheduling(StationInfoViewModel.Model.StationId, True)
                Else
                    MediaItemScheduling = Nothing
                End If
                Dim selected As New ObservableCollection(Of StationAttribute)
                Dim followedBy = MediaItemScheduling?.Restrictions?.ItemFollowedByAttributes
                If followedBy IsNot Nothing Then
                    For Each a In followedBy
                        Dim match = AllStationAttributes?.FirstOrDefault(Function(s) s.AttributeType = a.AttributeType AndAlso s.AttributeNumber = a.AttributeNumber)
                        If match IsNot Nothing Then selected.Add(match)
                    Next
                End If
                LinkFollowedByAttributeSelectedAttributes = selected
                NotifyPropertyChanged("MediaItem")
            End Set
        End Property

        Private _MediaItemScheduling As MediaItemScheduling
        Public Property MediaItemScheduling As MediaItemScheduling
            Get
                Return _MediaItemScheduling
            End Get
            Set(value As MediaItemScheduling)
                _MediaItemScheduling = value
                NotifyPropertyChanged("MediaItemScheduling")
            End Set
        End Property

        Private _LinkFollowedByAttributeSelectedAttributes As New ObservableCollection(Of StationAttribute)
        ''' <summary>
        ''' The attributes a song must have for this link to be scheduled before it.
        ''' </summary>
        Public Property LinkFollowedByAttributeSelectedAttributes As ObservableCollection(Of StationAttribute)
            Get
                Return _LinkFollowedByAttributeSelectedAttributes
            End Get
            Set(value As ObservableCollection(Of StationAttribute))
                _LinkFollowedByAttributeSelectedAttributes = value
                NotifyPropertyChanged("LinkFollowedByAttributeSelectedAttributes")
            End Set
        End Property

        Private _AdvertLines As New ObservableCollection(Of AdvertLine)
        Public Property AdvertLines As ObservableCollection(Of AdvertLine)
            Get
                Return _AdvertLines
            End Get
            Set(value As ObservableCollection(Of AdvertLine))
                _AdvertLines = value
                NotifyPropertyChanged("AdvertLines")
                NotifyPropertyChanged("HasAdvertLines")
            End Set
        End Property

        Public ReadOnly Property HasAdvertLines As Boolean
            Get
                Return _AdvertLines IsNot Nothing AndAlso _AdvertLines.Count > 0
            End Get
        End Property

        Private _IsEdited As Boolean
        Public ReadOnly Property IsEdited As Boolean
            Get
                Return _IsEdited
            End Get
        End Property

        Public Sub SetIsEdited(isEdited As Boolean)
            _IsEdited = isEdited
            NotifyPropertyChanged("IsEdited")
            NotifyPropertyChanged("HasAdvertLines")
            If Not IsLoading Then IsEditedChangedFunction?.Invoke(Me, isEdited)
        End Sub

        ''' <summary>
        ''' The search for the songs this link plays before: each attribute type is one set, any of
        ''' its attributes matching. Nothing when no attribute is selected.
        ''' </summary>
        Public Function PrepareLinkFollowedBySearchParams() As SearchMediaParams
            If _LinkFollowedByAttributeSelectedAttributes Is Nothing OrElse _LinkFollowedByAttributeSelectedAttributes.Count = 0 Then Return Nothing
            Dim stationId = If(StationInfoViewModel?.Model?.StationId, 0)
            Return New SearchMediaParams With {
                .StationId = stationId,
                .UseItemType = True,
                .ItemType = MediaItemTypes.Song,
                .AlternativeAttributes = (From a In _LinkFollowedByAttributeSelectedAttributes
                                          Group a By a.AttributeType Into g = Group
                                          Select g.Select(Function(x) New ItemAttribute(stationId, x.AttributeType, 0, x.AttributeNumber)).ToList).ToList}
        End Function

        Private _UpdateVersion As Integer
        ''' <summary>
        ''' Waits briefly so that several changes in a row are taken once, then writes the selected
        ''' attributes into the station's scheduling restrictions.
        ''' </summary>
        Public Async Function UpdateLinkFollowedByItemsResultsDelayedAsync() As Task
            Dim version = Threading.Interlocked.Increment(_UpdateVersion)
            Await Task.Delay(300)
            If version <> _UpdateVersion Then Return
            ApplyLinkFollowedByAttributes()
            NotifyPropertyChanged("LinkFollowedByAttributeSelectedAttributes")
        End Function

        ''' <summary>
        ''' Brings the edited link-followed-by attributes into the item's scheduling before it is saved.
        ''' </summary>
        Public Sub ValidatePerStationDetailsForSave()
            ApplyLinkFollowedByAttributes()
        End Sub

        Private Sub ApplyLinkFollowedByAttributes()
            If _MediaItemScheduling Is Nothing Then Return
            If _LinkFollowedByAttributeSelectedAttributes Is Nothing OrElse _LinkFollowedByAttributeSelectedAttributes.Count = 0 Then
                If _MediaItemScheduling.Restrictions IsNot Nothing Then _MediaItemScheduling.Restrictions.ItemFollowedByAttributes = Nothing
            Else
                If _MediaItemScheduling.Restrictions Is Nothing Then _MediaItemScheduling.Restrictions = New MediaItemSchedulingRestrictions
                _MediaItemScheduling.Restrictions.ItemFollowedByAttributes =
                    _LinkFollowedByAttributeSelectedAttributes.Select(Function(a) New SimpleItemAttribute With {.AttributeType = a.AttributeType, .AttributeNumber = a.AttributeNumber}).ToList
            End If
        End Sub

        Public Overrides Function ToString() As String
            Return If(StationInfoViewModel?.Model?.StationName, MyBase.ToString())
        End Function

    End Class

End Namespace
