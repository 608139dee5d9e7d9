Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace BRARIVONorwayService

    ''' <summary>
    ''' Value becomes the element's text, and _extendedValue becomes an attribute on that same
    ''' element. Both therefore sit on one element that has no child elements.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),
     System.SerializableAttribute(),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>
    Public Class _TpegLoc01SimplePointLocationSubtypeEnum
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' A null string writes no _extendedValue attribute.
        ''' </summary>
        Private _extendedValueField As String

        ''' <summary>
        ''' Holds what the Value property writes as the element's text.
        ''' </summary>
        Private valueField As TpegLoc01SimplePointLocationSubtypeEnum

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property _extendedValue() As String
            Get
                ' Returns the stored string as is, which may be Nothing.
                Return Me._extendedValueField
            End Get
            Set(ByVal value As String)
                ' Storing before notifying lets handlers read the updated attribute value.
                Me._extendedValueField = value
                Me.RaisePropertyChanged("_extendedValue")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlTextAttribute()>
        Public Property Value() As TpegLoc01SimplePointLocationSubtypeEnum
            Get
                Return Me.valueField
            End Get
            Set(ByVal value As TpegLoc01SimplePointLocationSubtypeEnum)
                ' VB names are not case-sensitive, so value here is the setter parameter and not
                ' the Value property. The field has a different name, which keeps this assignment
                ' from calling the property again.
                Me.valueField = value
                ' Raised on every assignment, even when the new value is the same as the old one.
                Me.RaisePropertyChanged("Value")
            End Set
        End Property

        ''' <summary>
        ''' The class inherits Object directly, so it declares the event here to meet the
        ''' INotifyPropertyChanged contract.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Protected, so derived types can also raise the event. It passes along any name it is
        ''' given without checking that a matching property exists.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' RaiseEvent does nothing when no handler is attached, so the setters work without
            ' subscribers. The sender is always this instance.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
End Namespace
