Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace BRARIVONorwayService

    ''' <summary>
    ''' Any elements declared by TpegPointDescriptor are written before
    ''' tpegJunctionPointDescriptorType.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),
     System.SerializableAttribute(),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>
    Public Class TpegJunctionPointDescriptor
        Inherits TpegPointDescriptor

        ''' <summary>
        ''' A null reference omits this element from the output.
        ''' </summary>
        Private tpegJunctionPointDescriptorTypeField As _TpegLoc03JunctionPointDescriptorSubtypeEnum

        ''' <summary>
        ''' The setters raise change events through the RaisePropertyChanged inherited along the
        ''' TpegPointDescriptor chain.
        ''' </summary>
        Private _tpegJunctionPointDescriptorExtensionField As _ExtensionType

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>
        Public Property tpegJunctionPointDescriptorType() As _TpegLoc03JunctionPointDescriptorSubtypeEnum
            Get
                ' Returns the stored wrapper reference unchanged. The getter creates no default,
                ' so the property reads as Nothing until something assigns it.
                Return Me.tpegJunctionPointDescriptorTypeField
            End Get
            Set(ByVal value As _TpegLoc03JunctionPointDescriptorSubtypeEnum)
                ' The field is written before the notification, so a PropertyChanged handler that
                ' reads the property back sees the new value.
                Me.tpegJunctionPointDescriptorTypeField = value
                ' The string must match the property name exactly for binding code to link the
                ' event to this property, so renaming the property means changing this literal
                ' too.
                Me.RaisePropertyChanged("tpegJunctionPointDescriptorType")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>
        Public Property _tpegJunctionPointDescriptorExtension() As _ExtensionType
            Get
                ' Order 1 on this property places the extension element after the subtype element
                ' when written. Like the other getter, it returns Nothing when unset.
                Return Me._tpegJunctionPointDescriptorExtensionField
            End Get
            Set(ByVal value As _ExtensionType)
                ' The setter never compares the old and new values, so assigning the same
                ' reference again still raises a notification.
                Me._tpegJunctionPointDescriptorExtensionField = value
                Me.RaisePropertyChanged("_tpegJunctionPointDescriptorExtension")
            End Set
        End Property
    End Class

End Namespace
