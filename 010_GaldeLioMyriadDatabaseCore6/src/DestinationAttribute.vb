Imports System.ComponentModel
Imports GaldeLio.MyriadMediaEngineCore6

''' <summary>
''' Holds where one imported value goes: a destination kind, plus the media field or station
''' attribute it targets, and raises change notifications for data binding.
''' </summary>
Public Class DestinationAttribute : Implements INotifyPropertyChanged


    Event PropertyChanged As PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    ''' <summary>
    ''' The Description texts label each kind; Ignored is the zero value, so a new instance starts
    ''' as Ignored.
    ''' </summary>
    Enum DestinationTypeEnum
        <Description("Do not import")> Ignored
        <Description("Media Attribute")> MediaAttribute
        <Description("Media Field")> MediaField
    End Enum

    Private _MediaField As MediaFieldMapping

    Public Property MediaField As MediaFieldMapping
        Get
            Return _MediaField
        End Get
        Set(value As MediaFieldMapping)
            ' Compares with the stored value's Equals; while the stored value is Nothing, any
            ' assignment, even Nothing, is stored and raises the event.
            If _MediaField Is Nothing OrElse Not _MediaField.Equals(value) Then
                _MediaField = value
                NotifyPropertyChanged("MediaField")
            End If
        End Set
    End Property


    Private _MediaAttribute As StationAttribute

    Public Property MediaAttribute As StationAttribute
        Get
            Return _MediaAttribute
        End Get
        Set(value As StationAttribute)
            ' Same equality check and Nothing handling as MediaField.
            If _MediaAttribute Is Nothing OrElse Not _MediaAttribute.Equals(value) Then
                _MediaAttribute = value
                NotifyPropertyChanged("MediaAttribute")
            End If
        End Set
    End Property


    Private _DestinationType As DestinationTypeEnum

    Public Property DestinationType As DestinationTypeEnum
        Get
            Return _DestinationType
        End Get
        Set(value As DestinationTypeEnum)
            ' IsIgnored and IsNotIgnored are computed from this value and have no setters, so a
            ' change here must also raise their names, or bound views keep stale values.
            If Not _DestinationType.Equals(value) Then
                _DestinationType = value
                NotifyPropertyChanged("DestinationType")
                NotifyPropertyChanged("IsIgnored")
                NotifyPropertyChanged("IsNotIgnored")
            End If
        End Set
    End Property

    Public ReadOnly Property IsIgnored As Boolean
        Get
            Return Me.DestinationType = DestinationTypeEnum.Ignored
        End Get
    End Property

    ''' <summary>
    ''' Always the opposite of IsIgnored: MediaAttribute or MediaField gives True.
    ''' </summary>
    Public ReadOnly Property IsNotIgnored As Boolean
        Get
            Return Me.DestinationType <> DestinationTypeEnum.Ignored
        End Get
    End Property

End Class
