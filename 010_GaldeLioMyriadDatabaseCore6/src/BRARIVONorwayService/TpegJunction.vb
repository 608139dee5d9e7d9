' A concrete TpegPoint describing a junction: coordinates, a junction name descriptor, zero or
' more ilc descriptors, zero or more other-name descriptors, and an extension. The serializer
' writes the inherited _tpegPointExtension first, then these members in Order 0 to 4. The class
' has no event of its own; its setters call the RaisePropertyChanged inherited from TpegPoint.
' Because TpegPoint lists it with XmlInclude, an instance can sit in a property typed TpegPoint,
' such as TpegSimplePoint.point.
Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace BRARIVONorwayService

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),
     System.SerializableAttribute(),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>
    Public Class TpegJunction
        Inherits TpegPoint

        Private pointCoordinatesField As PointCoordinates

        Private nameField As TpegJunctionPointDescriptor

        ''' <summary>
        ''' Each array entry is written as its own repeated ilc element with no wrapper element. A
        ''' Nothing array writes no ilc elements at all.
        ''' </summary>
        Private ilcField() As TpegIlcPointDescriptor

        ''' <summary>
        ''' Serialized as repeated otherName elements. Because the element is marked nullable, a
        ''' Nothing entry in the array is written as an element flagged xsi:nil rather than being
        ''' skipped.
        ''' </summary>
        Private otherNameField() As TpegOtherPointDescriptor

        Private _tpegJunctionExtensionField As _ExtensionType

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>
        Public Property pointCoordinates() As PointCoordinates
            Get
                Return Me.pointCoordinatesField
            End Get
            Set(ByVal value As PointCoordinates)
                Me.pointCoordinatesField = value
                Me.RaisePropertyChanged("pointCoordinates")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>
        Public Property name() As TpegJunctionPointDescriptor
            Get
                Return Me.nameField
            End Get
            Set(ByVal value As TpegJunctionPointDescriptor)
                Me.nameField = value
                Me.RaisePropertyChanged("name")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("ilc", Order:=2)>
        Public Property ilc() As TpegIlcPointDescriptor()
            Get
                ' Returns the stored array itself, so changing an entry in place alters this
                ' object without raising PropertyChanged. Assign a new array to notify listeners.
                Return Me.ilcField
            End Get
            Set(ByVal value As TpegIlcPointDescriptor())
                Me.ilcField = value
                Me.RaisePropertyChanged("ilc")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("otherName", IsNullable:=True, Order:=3)>
        Public Property otherName() As TpegOtherPointDescriptor()
            Get
                Return Me.otherNameField
            End Get
            Set(ByVal value As TpegOtherPointDescriptor())
                Me.otherNameField = value
                Me.RaisePropertyChanged("otherName")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>
        Public Property _tpegJunctionExtension() As _ExtensionType
            Get
                Return Me._tpegJunctionExtensionField
            End Get
            Set(ByVal value As _ExtensionType)
                Me._tpegJunctionExtensionField = value
                Me.RaisePropertyChanged("_tpegJunctionExtension")
            End Set
        End Property
    End Class

End Namespace
