' Carries a distance value as text together with an optional extension;
' AlertCMethod4PrimaryPointLocation uses it as its offset. The value and the extension are written
' as child elements in that order. Each setter raises PropertyChanged after assignment.
Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace BRARIVONorwayService

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>  _
    Public Class OffsetDistance
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' Stored as a string to match the nonNegativeInteger XML type. No parsing or range check
        ''' happens here, so callers converting it to a number must handle empty, negative or
        ''' oversized text themselves.
        ''' </summary>
        Private offsetDistanceField As String

        Private _offsetDistanceExtensionField As _ExtensionType

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=0)>  _
        Public Property offsetDistance() As String
            Get
                Return Me.offsetDistanceField
            End Get
            Set(ByVal value As String)
                Me.offsetDistanceField = value
                ' Setting Nothing still raises the event, and a Nothing string is left out of the
                ' serialized output.
                Me.RaisePropertyChanged("offsetDistance")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property _offsetDistanceExtension() As _ExtensionType
            Get
                Return Me._offsetDistanceExtensionField
            End Get
            Set(ByVal value As _ExtensionType)
                Me._offsetDistanceExtensionField = value
                Me.RaisePropertyChanged("_offsetDistanceExtension")
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
End Namespace
