' Holds one custom field's value for a bindable editor, tied to a MediaCustomFieldType that
' decides which typed setters accept writes. Each setter raises PropertyChanged only when the
' stored value really changes. Set FieldType before values: the text, number and boolean setters
' silently drop writes while it is Nothing or of another value type.
Imports System.ComponentModel
Imports GaldeLio.MyriadCore6.Media
Imports GaldeLio.MyriadMediaEngineCore6

Public Class SmoothEditCustomFieldClass
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler _
 Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Callers pass the property name as a string, so renaming a property needs its matching string
    ''' changed too.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Sub New()
    End Sub

    Sub New(newFieldType As MediaCustomFieldType)
        Me.FieldType = newFieldType
    End Sub

    Private _FieldType As MediaCustomFieldType
    Public Property FieldType As MediaCustomFieldType
        Get
            Return _FieldType
        End Get
        Set(value As MediaCustomFieldType)
            ' While the stored type is Nothing, every assignment notifies, even assigning Nothing
            ' again.
            If _FieldType Is Nothing OrElse Not _FieldType.Equals(value) Then
                _FieldType = value
                NotifyPropertyChanged("FieldType")
            End If
        End Set
    End Property

    Private _TextValue As String
    Public Property TextValue As String
        Get
            Return _TextValue
        End Get
        Set(value As String)

            ' Writes are ignored unless the type is Text; with a TrueFalse type, TextValue keeps
            ' its old value and no event fires.
            If Me.FieldType IsNot Nothing AndAlso Me.FieldType.FieldValueType = MediaFieldValueTypeEnum.Text Then
                ' While the stored text is Nothing, any assignment notifies, including Nothing
                ' again.
                If _TextValue Is Nothing OrElse Not _TextValue.Equals(value) Then
                    _TextValue = value
                    NotifyPropertyChanged("TextValue")
                End If
            End If

        End Set
    End Property

    Private _NumberValue As Double
    Public Property NumberValue As Double
        Get
            Return _NumberValue
        End Get
        Set(value As Double)

            If Me.FieldType IsNot Nothing Then
                ' Both FloatingPoint and Integer types store their value here as a Double.
                If Me.FieldType.FieldValueType = MediaFieldValueTypeEnum.FloatingPoint OrElse Me.FieldType.FieldValueType = MediaFieldValueTypeEnum.Integer Then
                    If Not _NumberValue.Equals(value) Then
                        _NumberValue = value
                        NotifyPropertyChanged("NumberValue")
                    End If
                End If
            End If

        End Set
    End Property

    Private _IntegerValue As Integer
    Public Property IntegerValue As Integer
        Get
            Return _IntegerValue
        End Get
        Set(value As Integer)

            ' Unlike the other value setters, this one has no field-type check and accepts any
            ' write.
            If Not _IntegerValue.Equals(value) Then
                _IntegerValue = value
                NotifyPropertyChanged("IntegerValue")
            End If

        End Set
    End Property

    Private _BooleanValue As Boolean
    Public Property BooleanValue As Boolean
        Get
            Return _BooleanValue
        End Get
        Set(value As Boolean)

            If Me.FieldType IsNot Nothing Then
                ' Only TrueFalse fields accept a boolean.
                If Me.FieldType.FieldValueType = MediaFieldValueTypeEnum.TrueFalse Then
                    If Not _BooleanValue.Equals(value) Then
                        _BooleanValue = value
                        NotifyPropertyChanged("BooleanValue")
                    End If
                End If
            End If

        End Set
    End Property

End Class
