' Abstract base for the point types, holding only an extension plus the PropertyChanged plumbing
' that derived point types reuse. The XmlInclude entries tell the serializer about TpegJunction
' and TpegNonJunctionPoint. A member typed TpegPoint can therefore hold either one, and it is
' written with an xsi:type naming the actual class.
Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace BRARIVONorwayService

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),
     System.SerializableAttribute(),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing"),
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TpegJunction)),
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TpegNonJunctionPoint))>
    Public MustInherit Class TpegPoint
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged

        Private _tpegPointExtensionField As _ExtensionType

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>
        Public Property _tpegPointExtension() As _ExtensionType
            Get
                Return Me._tpegPointExtensionField
            End Get
            Set(ByVal value As _ExtensionType)
                Me._tpegPointExtensionField = value
                Me.RaisePropertyChanged("_tpegPointExtension")
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Protected so that subclasses such as TpegJunction can raise the single event declared
        ''' here from their own setters.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
End Namespace
