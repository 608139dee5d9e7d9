' A concrete TpegPointLocation made of a simple-point subtype code, one TpegPoint and an
' extension. Serialized output starts with the inherited tpegDirection and
' _tpegPointLocationExtension, followed by tpegSimplePointLocationType, point and
' _tpegSimplePointExtension. Setters use the RaisePropertyChanged inherited from
' TpegPointLocation.
Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace BRARIVONorwayService


    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),
     System.SerializableAttribute(),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>
    Public Class TpegSimplePoint
        Inherits TpegPointLocation

        Private tpegSimplePointLocationTypeField As _TpegLoc01SimplePointLocationSubtypeEnum

        ''' <summary>
        ''' Typed as the abstract TpegPoint, so it must hold a subclass instance. For example, a
        ''' TpegJunction assigned here is written as a point element with xsi:type TpegJunction, and
        ''' its inherited point extension comes before its junction members.
        ''' </summary>
        Private pointField As TpegPoint

        Private _tpegSimplePointExtensionField As _ExtensionType

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>
        Public Property tpegSimplePointLocationType() As _TpegLoc01SimplePointLocationSubtypeEnum
            Get
                Return Me.tpegSimplePointLocationTypeField
            End Get
            Set(ByVal value As _TpegLoc01SimplePointLocationSubtypeEnum)
                Me.tpegSimplePointLocationTypeField = value
                Me.RaisePropertyChanged("tpegSimplePointLocationType")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>
        Public Property point() As TpegPoint
            Get
                Return Me.pointField
            End Get
            Set(ByVal value As TpegPoint)
                Me.pointField = value
                ' Reassigning point notifies listeners, but edits made inside the held TpegPoint
                ' raise that object's own event instead.
                Me.RaisePropertyChanged("point")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>
        Public Property _tpegSimplePointExtension() As _ExtensionType
            Get
                Return Me._tpegSimplePointExtensionField
            End Get
            Set(ByVal value As _ExtensionType)
                Me._tpegSimplePointExtensionField = value
                Me.RaisePropertyChanged("_tpegSimplePointExtension")
            End Set
        End Property
    End Class

End Namespace
