' Extends AlertCPoint with a direction, a primary point location and an extension. The result is a
' point described by one primary location plus a direction. When serialized, the base class's
' members are written first, then these three in their Order sequence. This class declares no
' event of its own, so its setters notify through the RaisePropertyChanged inherited from
' AlertCPoint.
Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace BRARIVONorwayService

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>  _
    Public Class AlertCMethod2Point
        Inherits AlertCPoint

        Private alertCDirectionField As AlertCDirection

        ''' <summary>
        ''' Holds an AlertCMethod2PrimaryPointLocation, which in turn wraps a single AlertCLocation.
        ''' This is the only point reference this class adds to its base.
        ''' </summary>
        Private alertCMethod2PrimaryPointLocationField As AlertCMethod2PrimaryPointLocation

        Private _alertCMethod2PointExtensionField As _ExtensionType

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property alertCDirection() As AlertCDirection
            Get
                Return Me.alertCDirectionField
            End Get
            Set(ByVal value As AlertCDirection)
                Me.alertCDirectionField = value
                Me.RaisePropertyChanged("alertCDirection")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property alertCMethod2PrimaryPointLocation() As AlertCMethod2PrimaryPointLocation
            Get
                Return Me.alertCMethod2PrimaryPointLocationField
            End Get
            Set(ByVal value As AlertCMethod2PrimaryPointLocation)
                Me.alertCMethod2PrimaryPointLocationField = value
                Me.RaisePropertyChanged("alertCMethod2PrimaryPointLocation")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property _alertCMethod2PointExtension() As _ExtensionType
            Get
                Return Me._alertCMethod2PointExtensionField
            End Get
            Set(ByVal value As _ExtensionType)
                Me._alertCMethod2PointExtensionField = value
                ' The string must equal the property name, because handlers use it to tell which
                ' member changed.
                Me.RaisePropertyChanged("_alertCMethod2PointExtension")
            End Set
        End Property
    End Class
End Namespace
