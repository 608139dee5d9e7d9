' Pairs an import source with a destination that is either ignored, a media attribute or a media
' field, and keeps a display name for that destination in step. Each setter raises PropertyChanged
' only when the value differs. The destination object is watched, so any change it reports
' recomputes the display name. AttributeMappingCollection holds these mappings beside the lists of
' station attributes and media fields they can point at. It turns any change inside a single
' mapping into a change notice for its whole Mappings property.
Imports System.ComponentModel
Imports GaldeLio.MyriadCore6.ModGeneral

<DebuggerDisplay("Source: {Source.Name}, Destination: {Destination.DestinationType} {Destination.MediaField?.Name} {Destination.MediaAttribute.AttributeType.EnumDescription}")>
Public Class AttributeMapping
    Implements INotifyPropertyChanged

    Public Sub New()
        ' A new mapping starts as Ignored, so the destination is not Nothing until a caller
        ' replaces it. Source is still Nothing here, so the display name stays Nothing.
        Destination = New DestinationAttribute With
            {.DestinationType = DestinationAttribute.DestinationTypeEnum.Ignored}
    End Sub

#Region "--PROPERTY CHANGED LOGIC--"

    ''' <summary>
    ''' Occurs when a property is changed.
    ''' </summary>
    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Raises the <see cref="PropertyChanged"/> event for the specified property.
    ''' </summary>
    ''' <param name="propName">Specifies the name of the property that has changed.</param>
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

#End Region

    Private _IsValid As Boolean
    Public Property IsValid As Boolean
        Get
            Return _IsValid
        End Get
        Set(value As Boolean)
            If Not _IsValid.Equals(value) Then
                _IsValid = value
                NotifyPropertyChanged(NameOf(IsValid))
            End If
        End Set
    End Property

    Private _ValidationMessage As String
    Public Property ValidationMessage As String
        Get
            Return _ValidationMessage
        End Get
        Set(value As String)
            ' The Nothing check comes first because Equals cannot be called on Nothing. As a
            ' result, assigning Nothing while the field is already Nothing still raises the event.
            ' The same holds for the other reference-type setters in this document.
            If _ValidationMessage Is Nothing OrElse Not _ValidationMessage.Equals(value) Then
                _ValidationMessage = value
                NotifyPropertyChanged(NameOf(ValidationMessage))
            End If
        End Set
    End Property

    Private _Source As ImportSourceAttribute
    Public Property Source As ImportSourceAttribute
        Get
            Return _Source
        End Get
        Set(value As ImportSourceAttribute)
            If _Source Is Nothing OrElse Not _Source.Equals(value) Then
                _Source = value
                NotifyPropertyChanged(NameOf(Source))
            End If
        End Set
    End Property

    ''' <summary>
    ''' WithEvents moves the PropertyChanged handler at the end of the class to whatever object is
    ''' assigned here, so replacing the destination stops updates coming from the old object.
    ''' </summary>
    Private WithEvents _Destination As DestinationAttribute
    Public Property Destination As DestinationAttribute
        Get
            Return _Destination
        End Get
        Set(value As DestinationAttribute)
            If _Destination Is Nothing OrElse Not _Destination.Equals(value) Then
                _Destination = value
                NotifyPropertyChanged(NameOf(Destination))
                ' Runs after the Destination notice has been raised, so a listener reacting to
                ' Destination still reads the old display name until DestinationDisplayName raises
                ' its own notice.
                UpdateDestinationDisplayName()
            End If
        End Set
    End Property

    Private _DestinationDisplayName As String
    Public Property DestinationDisplayName As String
        Get
            Return _DestinationDisplayName
        End Get
        Set(value As String)
            If _DestinationDisplayName Is Nothing OrElse Not _DestinationDisplayName.Equals(value) Then
                _DestinationDisplayName = value
                NotifyPropertyChanged(NameOf(DestinationDisplayName))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Derives the display name from the destination type. Ignored gives Nothing, MediaAttribute
    ''' gives the attribute's Description and MediaField gives the field's DisplayName, with Nothing
    ''' whenever the chosen object is absent. For example, a MediaField destination whose field has
    ''' DisplayName "Artist" yields "Artist". When Source is Nothing, the current name is left
    ''' untouched. Setting Source does not call this method, so the name only catches up on the next
    ''' destination change.
    ''' </summary>
    Private Sub UpdateDestinationDisplayName()
        If Source IsNot Nothing Then
            If Destination Is Nothing Then
                DestinationDisplayName = Nothing
            Else
                Select Case Destination.DestinationType
                    Case DestinationAttribute.DestinationTypeEnum.Ignored
                        DestinationDisplayName = Nothing
                    Case DestinationAttribute.DestinationTypeEnum.MediaAttribute
                        If Destination.MediaAttribute IsNot Nothing Then
                            DestinationDisplayName = Destination.MediaAttribute.Description
                        Else
                            DestinationDisplayName = Nothing
                        End If
                    Case DestinationAttribute.DestinationTypeEnum.MediaField
                        If Destination.MediaField Is Nothing Then
                            DestinationDisplayName = Nothing
                        Else
                            DestinationDisplayName = Destination.MediaField.DisplayName
                        End If
                End Select
            End If
        End If
    End Sub

    Private Sub _Destination_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _Destination.PropertyChanged
        UpdateDestinationDisplayName()
    End Sub
End Class

Public Class AttributeMappingCollection
    Implements INotifyPropertyChanged

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Occurs when a property is changed.
    ''' </summary>
    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Raises the <see cref="PropertyChanged"/> event for the specified property.
    ''' </summary>
    ''' <param name="propName">Specifies the name of the property that has changed.</param>
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

#Region "--PROPERTIES--"

    ''' <summary>
    ''' WithEvents ties the item-change handler at the end of the class to whichever collection
    ''' instance is currently assigned.
    ''' </summary>
    Private WithEvents _Mappings As New GaldeLio.Common6.TrulyObservableCollection(Of AttributeMapping)
    Public Property Mappings As GaldeLio.Common6.TrulyObservableCollection(Of AttributeMapping)
        Get
            Return _Mappings
        End Get
        Set(value As GaldeLio.Common6.TrulyObservableCollection(Of AttributeMapping))
            If _Mappings Is Nothing OrElse Not _Mappings.Equals(value) Then
                ' The outgoing collection is emptied before being replaced, so any other code
                ' still holding that instance sees it as empty.
                _Mappings?.Clear()
                _Mappings = value
                NotifyPropertyChanged(NameOf(Mappings))
            End If
        End Set
    End Property

    Private _MediaAttributes As New List(Of MyriadMediaEngineCore6.StationAttribute)
    Public Property MediaAttributes As List(Of MyriadMediaEngineCore6.StationAttribute)
        Get
            Return _MediaAttributes
        End Get
        Set(value As List(Of MyriadMediaEngineCore6.StationAttribute))
            If _MediaAttributes Is Nothing OrElse Not _MediaAttributes.Equals(value) Then
                _MediaAttributes = value
                NotifyPropertyChanged(NameOf(MediaAttributes))
            End If
        End Set
    End Property

    Private _MediaFields As New List(Of MediaFieldMapping)
    Public Property MediaFields As List(Of MediaFieldMapping)
        Get
            Return _MediaFields
        End Get
        Set(value As List(Of MediaFieldMapping))
            If _MediaFields Is Nothing OrElse Not _MediaFields.Equals(value) Then
                _MediaFields = value
                NotifyPropertyChanged(NameOf(MediaFields))
            End If
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Reports a property change inside any mapping as a change of Mappings itself, so a listener
    ''' on this object can react without subscribing to each item.
    ''' </summary>
    Private Sub _Mappings_ItemPropertyChangedEvent(sender As Object, e As PropertyChangedEventArgs) Handles _Mappings.ItemPropertyChangedEvent
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(NameOf(Mappings)))
    End Sub
End Class
