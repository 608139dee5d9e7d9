' Holds a measured-or-derived data type enum value as element text, with an optional
' _extendedValue attribute, in the roadTrafficData XML namespace. Each setter raises
' PropertyChanged after storing its value.
Namespace BRARIVONorwayService
    ''' <remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"), _
    System.SerializableAttribute(), _
    System.Diagnostics.DebuggerStepThroughAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/roadTrafficData")> _
    Public Class _MeasuredOrDerivedDataTypeEnum
        Implements System.ComponentModel.INotifyPropertyChanged

        Private _extendedValueField As String

        ''' <summary>
        ''' A non-nullable enum, so an unset instance still serializes the enum's zero value.
        ''' Unknown text on reading makes XmlSerializer throw.
        ''' </summary>
        Private valueField As MeasuredOrDerivedDataTypeEnum

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property _extendedValue() As String
            Get
                Return Me._extendedValueField
            End Get
            Set(value As String)
                Me._extendedValueField = value
                ' The event fires on every assignment. A Nothing string omits the attribute from
                ' the output.
                Me.RaisePropertyChanged("_extendedValue")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlTextAttribute()> _
        Public Property Value() As MeasuredOrDerivedDataTypeEnum
            Get
                Return Me.valueField
            End Get
            Set(value As MeasuredOrDerivedDataTypeEnum)
                Me.valueField = value
                Me.RaisePropertyChanged("Value")
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(propertyName As String)
            ' The local copy keeps the null check and the call working on the same delegate.
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub

    End Class

End Namespace
