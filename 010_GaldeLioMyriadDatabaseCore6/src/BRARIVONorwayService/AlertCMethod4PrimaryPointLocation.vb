' Pairs an AlertCLocation with an OffsetDistance, plus an optional extension, to give a primary
' point expressed as a location and an offset from it. Serialization writes alertCLocation, then
' offsetDistance, then the extension, following the Order values. The class declares its own
' PropertyChanged event and raises it from every setter after storing the value.
Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace BRARIVONorwayService

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>  _
    Public Class AlertCMethod4PrimaryPointLocation
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged

        Private alertCLocationField As AlertCLocation

        ''' <summary>
        ''' An OffsetDistance object, not a number. The serialized offsetDistance element contains a
        ''' child of the same name holding the digits, for example an offsetDistance element
        ''' wrapping an inner offsetDistance with text 250.
        ''' </summary>
        Private offsetDistanceField As OffsetDistance

        Private _alertCMethod4PrimaryPointLocationExtensionField As _ExtensionType

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property alertCLocation() As AlertCLocation
            Get
                Return Me.alertCLocationField
            End Get
            Set(ByVal value As AlertCLocation)
                Me.alertCLocationField = value
                Me.RaisePropertyChanged("alertCLocation")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property offsetDistance() As OffsetDistance
            Get
                Return Me.offsetDistanceField
            End Get
            Set(ByVal value As OffsetDistance)
                Me.offsetDistanceField = value
                Me.RaisePropertyChanged("offsetDistance")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property _alertCMethod4PrimaryPointLocationExtension() As _ExtensionType
            Get
                Return Me._alertCMethod4PrimaryPointLocationExtensionField
            End Get
            Set(ByVal value As _ExtensionType)
                Me._alertCMethod4PrimaryPointLocationExtensionField = value
                ' Written last because of Order 2. Changing the Order values changes element order
                ' in the output, and readers expecting the schema sequence rely on that order.
                Me.RaisePropertyChanged("_alertCMethod4PrimaryPointLocationExtension")
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
End Namespace
