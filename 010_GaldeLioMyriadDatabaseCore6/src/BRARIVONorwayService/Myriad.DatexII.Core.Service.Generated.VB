Option Infer Off
Option Strict On

Imports System.CodeDom.Compiler
Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports System.Xml.Serialization

Namespace BRARIVONorwayService
<Serializable>
<GeneratedCode("System.Xml", "4.8.9037.0")>
<DebuggerStepThrough>
<DesignerCategory("code")>
<XmlType([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>
Partial Public Class AlertCMethod2SecondaryPointLocation 
    Inherits Object
    Implements INotifyPropertyChanged

    Private _alertCLocation As AlertCLocation

    Private _alertCMethod2SecondaryPointLocationExtensionField As _ExtensionType

    '''<remarks/>
    <XmlElement(
        Order:=0)>
    Public Property alertCLocation() As AlertCLocation
        Get
            Return Me._alertCLocation
        End Get
        Set
            Me._alertCLocation = value
            Me.RaisePropertyChanged("alertCLocation")
        End Set
    End Property

    '''<remarks/>
    <XmlElement(
        Order:=1)>
    Public Property _alertCMethod2SecondaryPointLocationExtension() As _ExtensionType
        Get
            Return Me._alertCMethod2SecondaryPointLocationExtensionField
        End Get
        Set
            Me._alertCMethod2SecondaryPointLocationExtensionField = value
            Me.RaisePropertyChanged("_alertCMethod2SecondaryPointLocationExtension")
        End Set
    End Property

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Sub RaisePropertyChanged(propertyName As [String])
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub
End Class

<Serializable>
<GeneratedCode("System.Xml", "4.8.9037.0")>
<DebuggerStepThrough>
<DesignerCategory("code")>
<XmlType([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>
Partial Public Class AlertCLinearByCode 
    Inherits AlertCLinear

    Private _alertCDirection As AlertCDirection

    Private _locationCodeForLinearLocation As AlertCLocation

    Private _alertCLinearByCodeExtensionField As _ExtensionType

    '''<remarks/>
    <XmlElement(
        Order:=0)>
    Public Property alertCDirection() As AlertCDirection
        Get
            Return Me._alertCDirection
        End Get
        Set
            Me._alertCDirection = value
            Me.RaisePropertyChanged("alertCDirection")
        End Set
    End Property

    '''<remarks/>
    <XmlElement(
        Order:=1)>
    Public Property locationCodeForLinearLocation() As AlertCLocation
        Get
            Return Me._locationCodeForLinearLocation
        End Get
        Set
            Me._locationCodeForLinearLocation = value
            Me.RaisePropertyChanged("locationCodeForLinearLocation")
        End Set
    End Property

    '''<remarks/>
    <XmlElement(
        Order:=2)>
    Public Property _alertCLinearByCodeExtension() As _ExtensionType
        Get
            Return Me._alertCLinearByCodeExtensionField
        End Get
        Set
            Me._alertCLinearByCodeExtensionField = value
            Me.RaisePropertyChanged("_alertCLinearByCodeExtension")
        End Set
    End Property
End Class

<Serializable>
<GeneratedCode("System.Xml", "4.8.9037.0")>
<DebuggerStepThrough>
<DesignerCategory("code")>
<XmlType([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>
Partial Public Class LinearWithinLinearElement 
    Inherits Object
    Implements INotifyPropertyChanged

    Private _administrativeAreaOfLinearSection As MultilingualString

    Private _directionOnLinearSection As _DirectionEnum

    Private _directionRelativeOnLinearSection As _LinearDirectionEnum

    Private _heightGradeOfLinearSection As _HeightGradeEnum

    Private _linearElement As LinearElement

    Private _fromPoint As DistanceAlongLinearElement

    Private _toPoint As DistanceAlongLinearElement

    Private _linearWithinLinearElementExtensionField As _ExtensionType

    '''<remarks/>
    <XmlElement(
        Order:=0)>
    Public Property administrativeAreaOfLinearSection() As MultilingualString
        Get
            Return Me._administrativeAreaOfLinearSection
        End Get
        Set
            Me._administrativeAreaOfLinearSection = value
            Me.RaisePropertyChanged("administrativeAreaOfLinearSection")
        End Set
    End Property

    '''<remarks/>
    <XmlElement(
        Order:=1)>
    Public Property directionOnLinearSection() As _DirectionEnum
        Get
            Return Me._directionOnLinearSection
        End Get
        Set
            Me._directionOnLinearSection = value
            Me.RaisePropertyChanged("directionOnLinearSection")
        End Set
    End Property

    '''<remarks/>
    <XmlElement(
        Order:=2)>
    Public Property directionRelativeOnLinearSection() As _LinearDirectionEnum
        Get
            Return Me._directionRelativeOnLinearSection
        End Get
        Set
            Me._directionRelativeOnLinearSection = value
            Me.RaisePropertyChanged("directionRelativeOnLinearSection")
        End Set
    End Property

    '''<remarks/>
    <XmlElement(
        Order:=3)>
    Public Property heightGradeOfLinearSection() As _HeightGradeEnum
        Get
            Return Me._heightGradeOfLinearSection
        End Get
        Set
            Me._heightGradeOfLinearSection = value
            Me.RaisePropertyChanged("heightGradeOfLinearSection")
        End Set
    End Property

    '''<remarks/>
    <XmlElement(
        Order:=4)>
    Public Property linearElement() As LinearElement
        Get
            Return Me._linearElement
        End Get
        Set
            Me._linearElement = value
            Me.RaisePropertyChanged("linearElement")
        End Set
    End Property

    '''<remarks/>
    <XmlElement(
        Order:=5)>
    Public Property fromPoint() As DistanceAlongLinearElement
        Get
            Return Me._fromPoint
        End Get
        Set
            Me._fromPoint = value
            Me.RaisePropertyChanged("fromPoint")
        End Set
    End Property

    '''<remarks/>
    <XmlElement(
        Order:=6)>
    Public Property toPoint() As DistanceAlongLinearElement
        Get
            Return Me._toPoint
        End Get
        Set
            Me._toPoint = value
            Me.RaisePropertyChanged("toPoint")
        End Set
    End Property

    '''<remarks/>
    <XmlElement(
        Order:=7)>
    Public Property _linearWithinLinearElementExtension() As _ExtensionType
        Get
            Return Me._linearWithinLinearElementExtensionField
        End Get
        Set
            Me._linearWithinLinearElementExtensionField = value
            Me.RaisePropertyChanged("_linearWithinLinearElementExtension")
        End Set
    End Property

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Sub RaisePropertyChanged(propertyName As [String])
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub
End Class

<Serializable>
<XmlInclude(GetType(ItineraryByReference))>
<XmlInclude(GetType(ItineraryByIndexedLocations))>
<GeneratedCode("System.Xml", "4.8.9037.0")>
<DebuggerStepThrough>
<DesignerCategory("code")>
<XmlType([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>
Partial Public MustInherit Class Itinerary 
    Inherits LocationReference

    Private _routeDestination As Destination()

    Private _itineraryExtensionField As _ExtensionType

    '''<remarks/>
    <XmlElement("routeDestination",
        IsNullable:=True,
        Order:=0)>
    Public Property routeDestination() As Destination()
        Get
            Return Me._routeDestination
        End Get
        Set
            Me._routeDestination = value
            Me.RaisePropertyChanged("routeDestination")
        End Set
    End Property

    '''<remarks/>
    <XmlElement(
        Order:=1)>
    Public Property _itineraryExtension() As _ExtensionType
        Get
            Return Me._itineraryExtensionField
        End Get
        Set
            Me._itineraryExtensionField = value
            Me.RaisePropertyChanged("_itineraryExtension")
        End Set
    End Property
End Class

<Serializable>
<GeneratedCode("System.Xml", "4.8.9037.0")>
<DebuggerStepThrough>
<DesignerCategory("code")>
<XmlType([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>
Partial Public Class ItineraryByReference 
    Inherits Itinerary

    Private _predefinedItineraryReference As _PredefinedItineraryVersionedReference

    Private _itineraryByReferenceExtensionField As _ExtensionType

    '''<remarks/>
    <XmlElement(
        Order:=0)>
    Public Property predefinedItineraryReference() As _PredefinedItineraryVersionedReference
        Get
            Return Me._predefinedItineraryReference
        End Get
        Set
            Me._predefinedItineraryReference = value
            Me.RaisePropertyChanged("predefinedItineraryReference")
        End Set
    End Property

    '''<remarks/>
    <XmlElement(
        Order:=1)>
    Public Property _itineraryByReferenceExtension() As _ExtensionType
        Get
            Return Me._itineraryByReferenceExtensionField
        End Get
        Set
            Me._itineraryByReferenceExtensionField = value
            Me.RaisePropertyChanged("_itineraryByReferenceExtension")
        End Set
    End Property
End Class

<Serializable>
<GeneratedCode("System.Xml", "4.8.9037.0")>
<DebuggerStepThrough>
<DesignerCategory("code")>
<XmlType([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>
Partial Public Class ItineraryByIndexedLocations 
    Inherits Itinerary

    Private _locationContainedInItinerary As _LocationContainedInItinerary()

    Private _itineraryByIndexedLocationsExtensionField As _ExtensionType

    '''<remarks/>
    <XmlElement("locationContainedInItinerary",
        IsNullable:=True,
        Order:=0)>
    Public Property locationContainedInItinerary() As _LocationContainedInItinerary()
        Get
            Return Me._locationContainedInItinerary
        End Get
        Set
            Me._locationContainedInItinerary = value
            Me.RaisePropertyChanged("locationContainedInItinerary")
        End Set
    End Property

    '''<remarks/>
    <XmlElement(
        Order:=1)>
    Public Property _itineraryByIndexedLocationsExtension() As _ExtensionType
        Get
            Return Me._itineraryByIndexedLocationsExtensionField
        End Get
        Set
            Me._itineraryByIndexedLocationsExtensionField = value
            Me.RaisePropertyChanged("_itineraryByIndexedLocationsExtension")
        End Set
    End Property
End Class

<Serializable>
<GeneratedCode("System.Xml", "4.8.9037.0")>
<DebuggerStepThrough>
<DesignerCategory("code")>
<XmlType([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>
Partial Public Class _LocationContainedInItinerary 
    Inherits Object
    Implements INotifyPropertyChanged

    Private _location As Location

    Private _index As Integer

    '''<remarks/>
    <XmlElement(
        Order:=0)>
    Public Property location() As Location
        Get
            Return Me._location
        End Get
        Set
            Me._location = value
            Me.RaisePropertyChanged("location")
        End Set
    End Property

    '''<remarks/>
    <XmlAttribute>
    Public Property index() As Integer
        Get
            Return Me._index
        End Get
        Set
            Me._index = value
            Me.RaisePropertyChanged("index")
        End Set
    End Property

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Sub RaisePropertyChanged(propertyName As [String])
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub
End Class

<Serializable>
<GeneratedCode("System.Xml", "4.8.9037.0")>
<DebuggerStepThrough>
<DesignerCategory("code")>
<XmlType([Namespace]:="http://datex2.eu/schema/3/roadTrafficData")>
Partial Public Class MeasurementSiteTable 
    Inherits Object
    Implements INotifyPropertyChanged

    Private _measurementSiteTableIdentification As String

    Private _measurementSite As MeasurementSite()

    Private _informationManager As InternationalIdentifier

    Private _measurementSiteTableExtensionField As _ExtensionType

    Private _id As String

    Private _version As String

    '''<remarks/>
    <XmlElement(
        Order:=0)>
    Public Property measurementSiteTableIdentification() As String
        Get
            Return Me._measurementSiteTableIdentification
        End Get
        Set
            Me._measurementSiteTableIdentification = value
            Me.RaisePropertyChanged("measurementSiteTableIdentification")
        End Set
    End Property

    '''<remarks/>
    <XmlElement("measurementSite",
        Order:=1)>
    Public Property measurementSite() As MeasurementSite()
        Get
            Return Me._measurementSite
        End Get
        Set
            Me._measurementSite = value
            Me.RaisePropertyChanged("measurementSite")
        End Set
    End Property

    '''<remarks/>
    <XmlElement(
        Order:=2)>
    Public Property informationManager() As InternationalIdentifier
        Get
            Return Me._informationManager
        End Get
        Set
            Me._informationManager = value
            Me.RaisePropertyChanged("informationManager")
        End Set
    End Property

    '''<remarks/>
    <XmlElement(
        Order:=3)>
    Public Property _measurementSiteTableExtension() As _ExtensionType
        Get
            Return Me._measurementSiteTableExtensionField
        End Get
        Set
            Me._measurementSiteTableExtensionField = value
            Me.RaisePropertyChanged("_measurementSiteTableExtension")
        End Set
    End Property

    '''<remarks/>
    <XmlAttribute>
    Public Property id() As String
        Get
            Return Me._id
        End Get
        Set
            Me._id = value
            Me.RaisePropertyChanged("id")
        End Set
    End Property

    '''<remarks/>
    <XmlAttribute>
    Public Property version() As String
        Get
            Return Me._version
        End Get
        Set
            Me._version = value
            Me.RaisePropertyChanged("version")
        End Set
    End Property

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Sub RaisePropertyChanged(propertyName As [String])
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub
End Class

<Serializable>
<GeneratedCode("System.Xml", "4.8.9037.0")>
<DebuggerStepThrough>
<DesignerCategory("code")>
<XmlType([Namespace]:="http://datex2.eu/schema/3/roadTrafficData")>
Partial Public Class _SiteMeasurementsIndexPhysicalQuantity 
    Inherits Object
    Implements INotifyPropertyChanged

    Private _physicalQuantity As PhysicalQuantity

    Private _index As Integer

    '''<remarks/>
    <XmlElement(
        Order:=0)>
    Public Property physicalQuantity() As PhysicalQuantity
        Get
            Return Me._physicalQuantity
        End Get
        Set
            Me._physicalQuantity = value
            Me.RaisePropertyChanged("physicalQuantity")
        End Set
    End Property

    '''<remarks/>
    <XmlAttribute>
    Public Property index() As Integer
        Get
            Return Me._index
        End Get
        Set
            Me._index = value
            Me.RaisePropertyChanged("index")
        End Set
    End Property

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Sub RaisePropertyChanged(propertyName As [String])
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub
End Class

<Serializable>
<XmlInclude(GetType(TimeProfiledPhysicalQuantity))>
<XmlInclude(GetType(SinglePhysicalQuantity))>
<GeneratedCode("System.Xml", "4.8.9037.0")>
<DebuggerStepThrough>
<DesignerCategory("code")>
<XmlType([Namespace]:="http://datex2.eu/schema/3/roadTrafficData")>
Partial Public MustInherit Class PhysicalQuantity 
    Inherits Object
    Implements INotifyPropertyChanged

    Private _forecast As Boolean

    Private _forecastSpecified As Boolean

    Private _measurementEquipmentTypeUsed As MultilingualString

    Private _pertinentLocation As LocationReference

    Private _physicalQuantityFault As PhysicalQuantityFault()

    Private _source As Source

    Private _informationManagerOverride As InternationalIdentifier

    Private _physicalQuantityExtensionField As _ExtensionType

    '''<remarks/>
    <XmlElement(
        Order:=0)>
    Public Property forecast() As Boolean
        Get
            Return Me._forecast
        End Get
        Set
            Me._forecast = value
            Me.RaisePropertyChanged("forecast")
        End Set
    End Property

    '''<remarks/>
    <XmlIgnore>
    Public Property forecastSpecified() As Boolean
        Get
            Return Me._forecastSpecified
        End Get
        Set
            Me._forecastSpecified = value
            Me.RaisePropertyChanged("forecastSpecified")
        End Set
    End Property

    '''<remarks/>
    <XmlElement(
        Order:=1)>
    Public Property measurementEquipmentTypeUsed() As MultilingualString
        Get
            Return Me._measurementEquipmentTypeUsed
        End Get
        Set
            Me._measurementEquipmentTypeUsed = value
            Me.RaisePropertyChanged("measurementEquipmentTypeUsed")
        End Set
    End Property

    '''<remarks/>
    <XmlElement(
        Order:=2)>
    Public Property pertinentLocation() As LocationReference
        Get
            Return Me._pertinentLocation
        End Get
        Set
            Me._pertinentLocation = value
            Me.RaisePropertyChanged("pertinentLocation")
        End Set
    End Property

    '''<remarks/>
    <XmlElement("physicalQuantityFault",
        IsNullable:=True,
        Order:=3)>
    Public Property physicalQuantityFault() As PhysicalQuantityFault()
        Get
            Return Me._physicalQuantityFault
        End Get
        Set
            Me._physicalQuantityFault = value
            Me.RaisePropertyChanged("physicalQuantityFault")
        End Set
    End Property

    '''<remarks/>
    <XmlElement(
        Order:=4)>
    Public Property source() As Source
        Get
            Return Me._source
        End Get
        Set
            Me._source = value
            Me.RaisePropertyChanged("source")
        End Set
    End Property

    '''<remarks/>
    <XmlElement(
        Order:=5)>
    Public Property informationManagerOverride() As InternationalIdentifier
        Get
            Return Me._informationManagerOverride
        End Get
        Set
            Me._informationManagerOverride = value
            Me.RaisePropertyChanged("informationManagerOverride")
        End Set
    End Property

    '''<remarks/>
    <XmlElement(
        Order:=6)>
    Public Property _physicalQuantityExtension() As _ExtensionType
        Get
            Return Me._physicalQuantityExtensionField
        End Get
        Set
            Me._physicalQuantityExtensionField = value
            Me.RaisePropertyChanged("_physicalQuantityExtension")
        End Set
    End Property

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Sub RaisePropertyChanged(propertyName As [String])
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub
End Class

<Serializable>
<GeneratedCode("System.Xml", "4.8.9037.0")>
<DebuggerStepThrough>
<DesignerCategory("code")>
<XmlType([Namespace]:="http://datex2.eu/schema/3/roadTrafficData")>
Partial Public Class PhysicalQuantityFault 
    Inherits Fault

    Private _physicalQuantityFaultType As _PhysicalQuantityFaultEnum

    Private _physicalQuantityFaultExtensionField As _ExtensionType

    '''<remarks/>
    <XmlElement(
        Order:=0)>
    Public Property physicalQuantityFaultType() As _PhysicalQuantityFaultEnum
        Get
            Return Me._physicalQuantityFaultType
        End Get
        Set
            Me._physicalQuantityFaultType = value
            Me.RaisePropertyChanged("physicalQuantityFaultType")
        End Set
    End Property

    '''<remarks/>
    <XmlElement(
        Order:=1)>
    Public Property _physicalQuantityFaultExtension() As _ExtensionType
        Get
            Return Me._physicalQuantityFaultExtensionField
        End Get
        Set
            Me._physicalQuantityFaultExtensionField = value
            Me.RaisePropertyChanged("_physicalQuantityFaultExtension")
        End Set
    End Property
End Class
End Namespace
