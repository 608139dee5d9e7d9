' Holds per-clock scheduling options, serialized to JSON through Newtonsoft attributes, that raise
' change notifications for data binding. Most setters compare the incoming value with the stored
' one and raise PropertyChanged only on a real change, while the three integer setters assign with
' no notification. The category weightings collection is the single source for two filtered,
' sorted read-only views, so replacing the collection also notifies those view names. The
' simulcast log location is created on demand when read, so its getter never returns Nothing.
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports GaldeLio.MyriadCore6
Imports Newtonsoft.Json


Namespace Schedule

    Public Class ClockSettings
        Implements INotifyPropertyChanged

        Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Binding clients match on the string passed here, so each name must equal its property
        ''' name exactly or the change goes unseen.
        ''' </summary>
        Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub

        Private _OverrideStationRules As Boolean

        <JsonProperty()>
        Public Property OverrideStationRules As Boolean
            Get
                Return _OverrideStationRules
            End Get
            Set(value As Boolean)
                ' Skipping the assignment when the value is unchanged keeps a two-way binding from
                ' raising the event again for its own write.
                If Not (_OverrideStationRules.Equals(value)) Then
                    _OverrideStationRules = value
                    NotifyPropertyChanged("OverrideStationRules")
                End If
            End Set
        End Property

        Private _CategoryWeightings As New ObservableCollection(Of AttributeWeighting)

        <JsonProperty()>
        Public Property CategoryWeightings As ObservableCollection(Of AttributeWeighting)
            Get
                Return _CategoryWeightings
            End Get
            Set(value As ObservableCollection(Of AttributeWeighting))
                ' The Nothing test lets a value replace an empty field without calling Equals on
                ' Nothing. ObservableCollection does not override Equals, so this is reference
                ' equality: a different collection with the same items still counts as a change.
                If (_CategoryWeightings Is Nothing) OrElse Not (_CategoryWeightings.Equals(value)) Then
                    _CategoryWeightings = value
                    NotifyPropertyChanged("CategoryWeightings")
                    ' The two view properties are computed from this field, so they are notified
                    ' too. Adding or removing items raises only CollectionChanged on the
                    ' collection, not these property names.
                    NotifyPropertyChanged("SongCategoryWeightings")
                    NotifyPropertyChanged("LinkCategoryWeightings")
                End If
            End Set
        End Property

        Public ReadOnly Property SongCategoryWeightings As List(Of AttributeWeighting)
            Get
                If (_CategoryWeightings Is Nothing) Then
                    Return Nothing
                Else
                    ' Each read builds a new list, so adding to or removing from it leaves the
                    ' collection untouched. Song entries with categories 3, 1, 2 come back ordered
                    ' 1, 2, 3.
                    Return New List(Of AttributeWeighting)(From c In _CategoryWeightings Where c.ItemType = MediaItemTypes.Song Order By c.ItemCategory)
                End If
            End Get
        End Property

        Public ReadOnly Property LinkCategoryWeightings As List(Of AttributeWeighting)
            Get
                If (_CategoryWeightings Is Nothing) Then
                    Return Nothing
                Else
                    ' Same snapshot as the song view, keeping only AdvertisementSpot entries,
                    ' ordered by ItemCategory ascending.
                    Return New List(Of AttributeWeighting)(From c In _CategoryWeightings Where c.ItemType = MediaItemTypes.AdvertisementSpot Order By c.ItemCategory)
                End If
            End Get
        End Property

        Friend Function GetCategoryWeighting(ByVal itemType As MediaItemTypes, ByVal itemCategory As Integer) As AttributeWeighting
            ' Returns the first entry in collection order that matches both type and category, or
            ' Nothing when none matches. The non-short-circuit And evaluates both comparisons for
            ' every entry.
            Return CategoryWeightings.FirstOrDefault(Function(c As AttributeWeighting) c.ItemType = itemType And c.ItemCategory = itemCategory)
        End Function

        ''' <summary>
        ''' Defaults to 2 for a fresh instance, or when the JSON omits the key.
        ''' </summary>
        Private _AutoAddLinkInterval As Integer = 2

        <JsonProperty()>
        Public Property AutoAddLinkInterval As Integer
            Get
                Return _AutoAddLinkInterval
            End Get
            Set(value As Integer)
                _AutoAddLinkInterval = value
            End Set
        End Property

        ''' <summary>
        ''' Defaults to True, while the other Use flags in this class default to False.
        ''' </summary>
        Private _UseAutoAddLinkInterval As Boolean = True

        <JsonProperty()>
        Public Property UseAutoAddLinkInterval As Boolean
            Get
                Return _UseAutoAddLinkInterval
            End Get
            Set(value As Boolean)
                If Not (_UseAutoAddLinkInterval.Equals(value)) Then
                    _UseAutoAddLinkInterval = value
                    NotifyPropertyChanged("UseAutoAddLinkInterval")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Defaults to sixty minutes. TimeSpan.Equals compares ticks, so any difference in length,
        ''' however small, counts as a change.
        ''' </summary>
        Private _MinimumDuration As TimeSpan = TimeSpan.FromMinutes(60.0)

        <JsonProperty()>
        Public Property MinimumDuration As TimeSpan
            Get
                Return _MinimumDuration
            End Get
            Set(value As TimeSpan)
                If Not (_MinimumDuration.Equals(value)) Then
                    _MinimumDuration = value
                    NotifyPropertyChanged("MinimumDuration")
                End If
            End Set
        End Property

        Private _UseStartWithMediaId As Boolean = False

        <JsonProperty()>
        Public Property UseStartWithMediaId As Boolean
            Get
                Return _UseStartWithMediaId
            End Get
            Set(value As Boolean)
                If Not (_UseStartWithMediaId.Equals(value)) Then
                    _UseStartWithMediaId = value
                    NotifyPropertyChanged("UseStartWithMediaId")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Defaults to 1, while FinishWithMediaId defaults to 2.
        ''' </summary>
        Private _StartWithMediaId As Integer = 1

        <JsonProperty()>
        Public Property StartWithMediaId As Integer
            Get
                Return _StartWithMediaId
            End Get
            Set(value As Integer)
                _StartWithMediaId = value
            End Set
        End Property

        Private _UseFinishWithMediaId As Boolean = False

        <JsonProperty()>
        Public Property UseFinishWithMediaId As Boolean
            Get
                Return _UseFinishWithMediaId
            End Get
            Set(value As Boolean)
                If Not (_UseFinishWithMediaId.Equals(value)) Then
                    _UseFinishWithMediaId = value
                    NotifyPropertyChanged("UseFinishWithMediaId")
                End If
            End Set
        End Property

        Private _FinishWithMediaId As Integer = 2

        <JsonProperty()>
        Public Property FinishWithMediaId As Integer
            Get
                Return _FinishWithMediaId
            End Get
            Set(value As Integer)
                _FinishWithMediaId = value
            End Set
        End Property

        Private _UseStartAutoHook As Boolean = False

        <JsonProperty()>
        Public Property UseStartAutoHook As Boolean
            Get
                Return _UseStartAutoHook
            End Get
            Set(value As Boolean)
                If Not (_UseStartAutoHook.Equals(value)) Then
                    _UseStartAutoHook = value
                    NotifyPropertyChanged("UseStartAutoHook")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Starting with a new instance means a fresh object, or JSON that omits this key, still
        ''' yields usable parameters instead of Nothing.
        ''' </summary>
        Private _StartAutoHook As New AutoHookParams

        <JsonProperty()>
        Public Property StartAutoHook As AutoHookParams
            Get
                Return _StartAutoHook
            End Get
            Set(value As AutoHookParams)
                If (_StartAutoHook Is Nothing) OrElse Not (_StartAutoHook.Equals(value)) Then
                    _StartAutoHook = value
                    NotifyPropertyChanged("StartAutoHook")
                End If
            End Set
        End Property

        Private _SimulcastLogFilesLocation As LogFilesLocation

        ''' <summary>
        ''' Stored under the JSON key "Sim", so the property can be renamed freely, but changing
        ''' this key would stop existing data from loading into it.
        ''' </summary>
        <JsonProperty(PropertyName:="Sim")>
        Public Property SimulcastLogFilesLocation As LogFilesLocation
            Get
                ' Creating the default on read also runs when the serializer reads the property,
                ' so saved JSON holds an object here. If the property was set to Nothing, the next
                ' read replaces it with a new default.
                If (_SimulcastLogFilesLocation Is Nothing) Then
                    ' The simulcast location starts with single-path mode and the related suffix
                    ' both turned off.
                    _SimulcastLogFilesLocation = New LogFilesLocation() With {.SupportsMultipleFilePaths = False, .RelatedSuffixEnabled = False}
                End If
                Return _SimulcastLogFilesLocation
            End Get
            Set(value As LogFilesLocation)
                ' Same Nothing guard as the other object setters, so assigning into an empty field
                ' always stores the value and notifies.
                If (_SimulcastLogFilesLocation Is Nothing) OrElse Not (_SimulcastLogFilesLocation.Equals(value)) Then
                    _SimulcastLogFilesLocation = value
                    NotifyPropertyChanged("SimulcastLogFilesLocation")
                End If
            End Set
        End Property

    End Class

End Namespace
