Imports System.ComponentModel
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6

''' <summary>
''' Acts as a wrapper around a StationAttribute so if can also be selected or not in a set of attributes
''' </summary>
Public Class SelectableStationAttribute
    Implements INotifyPropertyChanged


    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' propName must match a property name exactly, or bound WPF views will not refresh.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub


    ''' <summary>
    ''' Raised whenever the selected state of the attribute changes
    ''' </summary>
    ''' <param name="sender">The actually property that changed</param>
    ''' <param name="newValue">The new value of the selected state</param>
    ''' <remarks></remarks>
    Public Delegate Sub OnSelectedChangedDelegate(sender As SelectableStationAttribute, newValue As Boolean)

    ''' <summary>
    ''' Pass in your handler here to receive an event whenever the IsSelected value changes
    ''' </summary>
    ''' <remarks></remarks>
    <Newtonsoft.Json.JsonIgnore>
    Public OnSelectedChangedHandler As OnSelectedChangedDelegate

    ''' <summary>
    ''' Stores information about the station attribute
    ''' </summary>
    ''' <remarks></remarks>
    Private _Attribute As StationAttribute

    ''' <summary>
    ''' The attribute being wrapped in this object
    ''' </summary>
    Public Property Attribute() As StationAttribute
        Get
            Return _Attribute
        End Get
        Set(ByVal value As StationAttribute)
            _Attribute = value
        End Set
    End Property


    ''' <summary>
    ''' The handler is left as Nothing, so selection changes raise only PropertyChanged.
    ''' </summary>
    Sub New()

    End Sub

    ''' <summary>
    ''' Creates a new selectable station attribute from a station attribute
    ''' </summary>
    ''' <param name="attribute">Station Attribute</param>
    ''' <remarks></remarks>
    Sub New(attribute As StationAttribute, isSelectedChanged As OnSelectedChangedDelegate)

        ' The handler may be Nothing. The constructor does not set IsSelected, so it starts False
        ' without a callback.
        Me.Attribute = attribute
        Me.OnSelectedChangedHandler = isSelectedChanged
    End Sub

    Private _IsSelected As Boolean
    ''' <summary>
    ''' True if this attribute is selected
    ''' </summary>
    ''' <remarks></remarks>
    Public Property IsSelected() As Boolean
        Get
            Return _IsSelected
        End Get
        Set(value As Boolean)
            ' Only a real change calls the handler, with the new value, and then raises
            ' PropertyChanged. Setting the same value does nothing.
            If Not _IsSelected.Equals(value) Then
                _IsSelected = value
                If OnSelectedChangedHandler IsNot Nothing Then
                    OnSelectedChangedHandler(Me, IsSelected)
                End If
                NotifyPropertyChanged("IsSelected")
            End If
        End Set
    End Property

    Private _SelectedLevel As Integer
    ''' <summary>
    ''' The level to which this attribute is added to the selected property.  Each time a track is 
    ''' checked against this selection set, then this value will be added to the tracks match score
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SelectedLevel As Integer
        Get
            Return _SelectedLevel
        End Get
        Set(value As Integer)
            ' A level change also calls the handler, passing the unchanged IsSelected, and raises
            ' IsSelected as well. Selection listeners therefore hear about level changes too.
            If Not _SelectedLevel.Equals(value) Then
                _SelectedLevel = value
                If OnSelectedChangedHandler IsNot Nothing Then
                    OnSelectedChangedHandler(Me, IsSelected)
                End If
                NotifyPropertyChanged("IsSelected")
                NotifyPropertyChanged("SelectedLevel")
            End If
        End Set
    End Property

End Class
