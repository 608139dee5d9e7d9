' Holds one custom field's type, a text value, typed integer, number and boolean values, and
' enabled and selected flags, each as a property that raises PropertyChanged so bound views
' refresh. Every setter compares with the stored value and notifies only on a real change, and the
' constructor goes through those setters to set the type and text value.
Imports System.ComponentModel
Imports GaldeLio.MyriadMediaEngineCore6

Namespace Media.MassChange
Public Class MassChangeCustomField
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Callers pass the exact property name so listeners can match it.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Private _IsEnabled As Boolean
    Public Property IsEnabled As Boolean
        Get
            Return _IsEnabled
        End Get
        Set(ByVal value As Boolean)
            ' Value types compare directly, so assigning the same flag again raises nothing.
            If Not _IsEnabled.Equals(value) Then
                _IsEnabled = value
                NotifyPropertyChanged("IsEnabled")
            End If
        End Set
    End Property

    Private _FieldType As MediaCustomFieldType
    Public Property FieldType As MediaCustomFieldType
        Get
            Return _FieldType
        End Get
        Set(ByVal value As MediaCustomFieldType)
            ' The Nothing check comes first because calling Equals on a Nothing field would throw;
            ' while the field is Nothing, any assignment, even Nothing again, stores and notifies.
            If _FieldType Is Nothing OrElse Not _FieldType.Equals(value) Then
                _FieldType = value
                NotifyPropertyChanged("FieldType")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Whether a media search filters on this field.
    ''' </summary>
    Private _IsSelected As Boolean
    Public Property IsSelected As Boolean
        Get
            Return _IsSelected
        End Get
        Set(ByVal value As Boolean)
            If Not _IsSelected.Equals(value) Then
                _IsSelected = value
                NotifyPropertyChanged("IsSelected")
            End If
        End Set
    End Property

    Private _Value As String
    Public Property Value As String
        Get
            Return _Value
        End Get
        Set(ByVal value As String)
            ' With _Value Nothing, assigning Nothing still notifies; with "a" stored, assigning
            ' "a" raises nothing, while assigning Nothing stores it and notifies.
            If _Value Is Nothing OrElse Not _Value.Equals(value) Then
                _Value = value
                NotifyPropertyChanged("Value")
            End If
        End Set
    End Property

    Private _IntegerValue As Integer
    Public Property IntegerValue As Integer
        Get
            Return _IntegerValue
        End Get
        Set(ByVal value As Integer)
            If Not _IntegerValue.Equals(value) Then
                _IntegerValue = value
                NotifyPropertyChanged("IntegerValue")
            End If
        End Set
    End Property

    Private _NumberValue As Double
    Public Property NumberValue As Double
        Get
            Return _NumberValue
        End Get
        Set(ByVal value As Double)
            ' Double.Equals treats NaN as equal to NaN, so assigning NaN twice notifies once; 0.0
            ' and -0.0 also compare equal, so the second is skipped.
            If Not _NumberValue.Equals(value) Then
                _NumberValue = value
                NotifyPropertyChanged("NumberValue")
            End If
        End Set
    End Property

    Private _BooleanValue As Boolean
    Public Property BooleanValue As Boolean
        Get
            Return _BooleanValue
        End Get
        Set(ByVal value As Boolean)
            If Not _BooleanValue.Equals(value) Then
                _BooleanValue = value
                NotifyPropertyChanged("BooleanValue")
            End If
        End Set
    End Property

    ''' <summary>
    ''' PropertyChanged fires here before any handler can be attached; since _FieldType starts as
    ''' Nothing, the type is stored even when type is Nothing.
    ''' </summary>
    Public Sub New(ByVal type As MediaCustomFieldType, ByVal value As String)
        FieldType = type
        Me.Value = value
    End Sub
End Class
End Namespace
