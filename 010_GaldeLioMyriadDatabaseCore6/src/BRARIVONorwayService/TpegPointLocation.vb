' Abstract base for point locations, holding a direction and an extension and providing change
' notification for its subclasses. XmlInclude registers TpegSimplePoint and TpegFramedPoint, so a
' member declared as TpegPointLocation is serialized with an xsi:type naming the concrete class.
' The base members tpegDirection and the extension are written before the subclass's own elements.
Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace BRARIVONorwayService

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),
     System.SerializableAttribute(),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing"),
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TpegSimplePoint)),
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TpegFramedPoint))>
    Public MustInherit Class TpegPointLocation
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' Written first, as Order 0, ahead of the extension and ahead of any subclass elements.
        ''' </summary>
        Private tpegDirectionField As _DirectionEnum

        Private _tpegPointLocationExtensionField As _ExtensionType

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>
        Public Property tpegDirection() As _DirectionEnum
            Get
                Return Me.tpegDirectionField
            End Get
            Set(ByVal value As _DirectionEnum)
                Me.tpegDirectionField = value
                Me.RaisePropertyChanged("tpegDirection")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>
        Public Property _tpegPointLocationExtension() As _ExtensionType
            Get
                Return Me._tpegPointLocationExtensionField
            End Get
            Set(ByVal value As _ExtensionType)
                Me._tpegPointLocationExtensionField = value
                Me.RaisePropertyChanged("_tpegPointLocationExtension")
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Protected so that subclasses such as TpegSimplePoint can raise this single event.
        ''' PropertyChangedEventArgs carries only the name, so handlers must read the new value back
        ''' from the property.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
End Namespace
