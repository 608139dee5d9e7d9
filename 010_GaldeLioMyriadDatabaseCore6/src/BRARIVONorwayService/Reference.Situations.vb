' Defines the situation data model that XmlSerializer maps to and from XML: transit,
' service-disruption and generic situation records, the Situation container with its header, and
' small wrapper classes that pair an enumerated value with a free-text extension. Each class keeps
' one private backing field per XML element or attribute. Each property setter stores the value
' and then raises PropertyChanged with that property's own name, so bound views see every
' assignment. The Order values on the element attributes fix the sequence in which child elements
' are written and expected when read. Each Date member is paired with a Specified flag that
' decides whether its element appears at all.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace BRARIVONorwayService
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation")>  _
    Public Class TransitInformation
        Inherits ServiceInformation
        
        ''' <summary>
        ''' Backing field for the first of this class's own child elements (Order 0). Once any
        ''' serialized member of a class carries an Order, XmlSerializer requires all of them to
        ''' carry one, so a property added here needs an Order as well. While the field is Nothing,
        ''' the element is left out of the XML.
        ''' </summary>
        Private journeyDestinationField As MultilingualString
        
        ''' <summary>
        ''' Origin text for the journey, written second (Order 1). Like the destination it is a
        ''' reference, so Nothing means the element is simply absent rather than empty.
        ''' </summary>
        Private journeyOriginField As MultilingualString
        
        ''' <summary>
        ''' Plain string written as element text at Order 2. An empty string still produces an empty
        ''' element, while Nothing produces none.
        ''' </summary>
        Private journeyReferenceField As String
        
        ''' <summary>
        ''' Holds the transit service information wrapper written at Order 3, between the journey
        ''' reference and the service type.
        ''' </summary>
        Private transitServiceInformationField As _TransitServiceInformationEnum
        
        Private transitServiceTypeField As _TransitServiceTypeEnum
        
        ''' <summary>
        ''' Date is a value type, so this field can never be Nothing. It starts at Date.MinValue,
        ''' and whether it reaches the XML is decided by scheduledDepartureTimeFieldSpecified
        ''' instead.
        ''' </summary>
        Private scheduledDepartureTimeField As Date
        
        ''' <summary>
        ''' XmlSerializer reads this flag through scheduledDepartureTimeSpecified. While it is
        ''' False, the scheduledDepartureTime element is omitted on write. On read, it becomes True
        ''' only when the element was present in the input.
        ''' </summary>
        Private scheduledDepartureTimeFieldSpecified As Boolean
        
        ''' <summary>
        ''' Extension content written last (Order 6), so it always follows every standard element of
        ''' this record.
        ''' </summary>
        Private _transitInformationExtensionField As _ExtensionType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property journeyDestination() As MultilingualString
            Get
                Return Me.journeyDestinationField
            End Get
            Set
                Me.journeyDestinationField = value
                ' The event is raised after the field is stored, so a handler that reads
                ' journeyDestination back sees the new value. It fires even when the same value is
                ' assigned twice.
                Me.RaisePropertyChanged("journeyDestination")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property journeyOrigin() As MultilingualString
            Get
                Return Me.journeyOriginField
            End Get
            Set
                Me.journeyOriginField = value
                Me.RaisePropertyChanged("journeyOrigin")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property journeyReference() As String
            Get
                Return Me.journeyReferenceField
            End Get
            Set
                Me.journeyReferenceField = value
                ' Raised with the literal property name. Renaming the property without changing
                ' this string would make handlers keyed on the name stop matching.
                Me.RaisePropertyChanged("journeyReference")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property transitServiceInformation() As _TransitServiceInformationEnum
            Get
                Return Me.transitServiceInformationField
            End Get
            Set
                Me.transitServiceInformationField = value
                Me.RaisePropertyChanged("transitServiceInformation")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property transitServiceType() As _TransitServiceTypeEnum
            Get
                Return Me.transitServiceTypeField
            End Get
            Set
                Me.transitServiceTypeField = value
                Me.RaisePropertyChanged("transitServiceType")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=5)>  _
        Public Property scheduledDepartureTime() As Date
            Get
                Return Me.scheduledDepartureTimeField
            End Get
            Set
                ' Assigning a time here does not touch the Specified flag. For example, setting
                ' 08:30 while scheduledDepartureTimeSpecified stays False still writes no
                ' departure element, so callers producing XML must set both.
                Me.scheduledDepartureTimeField = value
                Me.RaisePropertyChanged("scheduledDepartureTime")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property scheduledDepartureTimeSpecified() As Boolean
            Get
                ' The XmlIgnore attribute keeps this flag out of the XML itself. XmlSerializer
                ' finds it only by the name pattern of the member name plus Specified, so renaming
                ' it would silently break the omission of scheduledDepartureTime.
                Return Me.scheduledDepartureTimeFieldSpecified
            End Get
            Set
                Me.scheduledDepartureTimeFieldSpecified = value
                ' The flag change is announced like any other property, so a view can react when
                ' the departure time switches between present and absent.
                Me.RaisePropertyChanged("scheduledDepartureTimeSpecified")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=6)>  _
        Public Property _transitInformationExtension() As _ExtensionType
            Get
                Return Me._transitInformationExtensionField
            End Get
            Set
                Me._transitInformationExtensionField = value
                ' Ends the setter chain of TransitInformation. Like the other record classes,
                ' RaisePropertyChanged here is not declared in this class but comes from its base
                ' type.
                Me.RaisePropertyChanged("_transitInformationExtension")
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation")>  _
    Public Class ServiceDisruption
        Inherits ServiceInformation
        
        ''' <summary>
        ''' The XmlElement attribute names each item serviceDisruptionType, so the array is written
        ''' as repeated sibling elements with no wrapping element. Both a Nothing array and an empty
        ''' array therefore write no elements. On read, absent elements leave the field Nothing.
        ''' </summary>
        Private serviceDisruptionTypeField() As _ServiceDisruptionTypeEnum
        
        ''' <summary>
        ''' Extension content written after all serviceDisruptionType items (Order 1).
        ''' </summary>
        Private _serviceDisruptionExtensionField As _ExtensionType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("serviceDisruptionType", Order:=0)>  _
        Public Property serviceDisruptionType() As _ServiceDisruptionTypeEnum()
            Get
                Return Me.serviceDisruptionTypeField
            End Get
            Set
                ' Stores the caller's array reference, not a copy. Changing an item of that array
                ' later changes this record's data without raising PropertyChanged, so replace the
                ' whole array when listeners must be told.
                Me.serviceDisruptionTypeField = value
                Me.RaisePropertyChanged("serviceDisruptionType")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property _serviceDisruptionExtension() As _ExtensionType
            Get
                Return Me._serviceDisruptionExtensionField
            End Get
            Set
                Me._serviceDisruptionExtensionField = value
                Me.RaisePropertyChanged("_serviceDisruptionExtension")
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation")>  _
    Public Class RoadOperatorServiceDisruption
        Inherits ServiceInformation
        
        ''' <summary>
        ''' Repeated roadOperatorServiceDisruptionType elements map to this array in document order.
        ''' For example, three such elements on read give a three-item array, index 0 holding the
        ''' first.
        ''' </summary>
        Private roadOperatorServiceDisruptionTypeField() As _RoadOperatorServiceDisruptionTypeEnum
        
        Private _roadOperatorServiceDisruptionExtensionField As _ExtensionType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("roadOperatorServiceDisruptionType", Order:=0)>  _
        Public Property roadOperatorServiceDisruptionType() As _RoadOperatorServiceDisruptionTypeEnum()
            Get
                Return Me.roadOperatorServiceDisruptionTypeField
            End Get
            Set
                ' As with serviceDisruptionType, only assigning a new array raises the event.
                ' Editing items in place is invisible to listeners.
                Me.roadOperatorServiceDisruptionTypeField = value
                Me.RaisePropertyChanged("roadOperatorServiceDisruptionType")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property _roadOperatorServiceDisruptionExtension() As _ExtensionType
            Get
                Return Me._roadOperatorServiceDisruptionExtensionField
            End Get
            Set
                Me._roadOperatorServiceDisruptionExtensionField = value
                Me.RaisePropertyChanged("_roadOperatorServiceDisruptionExtension")
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation")>  _
    Public Class GenericSituationRecord
        Inherits SituationRecord
        
        ''' <summary>
        ''' Free-text name for a record that fits none of the specific record types. It is written
        ''' at Order 0, ahead of the extension.
        ''' </summary>
        Private genericSituationRecordNameField As String
        
        Private _genericSituationRecordExtensionField As _ExtensionType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property genericSituationRecordName() As String
            Get
                Return Me.genericSituationRecordNameField
            End Get
            Set
                ' A Nothing name omits the element; any string, even an empty one, writes it.
                Me.genericSituationRecordNameField = value
                Me.RaisePropertyChanged("genericSituationRecordName")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property _genericSituationRecordExtension() As _ExtensionType
            Get
                Return Me._genericSituationRecordExtensionField
            End Get
            Set
                Me._genericSituationRecordExtensionField = value
                Me.RaisePropertyChanged("_genericSituationRecordExtension")
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation")>  _
    Public Class Situation
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Severity for the situation as a whole, written first (Order 0). Its value is independent
        ''' of any severity the individual records may carry.
        ''' </summary>
        Private overallSeverityField As _SeverityEnum
        
        ''' <summary>
        ''' Value-type time of this situation version. It defaults to Date.MinValue, and like the
        ''' departure time above it is written only when its Specified flag is True.
        ''' </summary>
        Private situationVersionTimeField As Date
        
        ''' <summary>
        ''' Paired flag for situationVersionTime, hidden from the XML. After a read, it tells
        ''' whether the version time was actually supplied or the field merely holds its default.
        ''' </summary>
        Private situationVersionTimeFieldSpecified As Boolean
        
        ''' <summary>
        ''' Single header element written at Order 2, after the severity and version time and before
        ''' any records.
        ''' </summary>
        Private headerInformationField As HeaderInformation
        
        ''' <summary>
        ''' Records of this situation, written as repeated situationRecord elements. An item whose
        ''' runtime type is a subclass such as GenericSituationRecord is written with an xsi:type
        ''' attribute naming that subclass, as long as the serializer knows that subclass.
        ''' </summary>
        Private situationRecordField() As SituationRecord
        
        ''' <summary>
        ''' IsNullable is True, so a Nothing item inside this array is written as a relatedSituation
        ''' element marked xsi:nil instead of being dropped. For example, an array of (ref, Nothing,
        ''' ref) writes three elements and reads back as three items with the middle one Nothing.
        ''' </summary>
        Private relatedSituationField() As SituationReference
        
        Private informationManagerField As InternationalIdentifier
        
        ''' <summary>
        ''' A single record held apart from the situationRecord array and written after the
        ''' information manager (Order 6).
        ''' </summary>
        Private situationSummaryField As SituationRecord
        
        ''' <summary>
        ''' Extension content of the situation, written last among its elements (Order 7).
        ''' </summary>
        Private _situationExtensionField As _ExtensionType
        
        ''' <summary>
        ''' Written as an XML attribute on the situation element rather than as a child element.
        ''' While it is Nothing, the attribute is omitted.
        ''' </summary>
        Private idField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property overallSeverity() As _SeverityEnum
            Get
                Return Me.overallSeverityField
            End Get
            Set
                Me.overallSeverityField = value
                Me.RaisePropertyChanged("overallSeverity")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property situationVersionTime() As Date
            Get
                Return Me.situationVersionTimeField
            End Get
            Set
                Me.situationVersionTimeField = value
                ' The Specified flag is not changed here, so a new version time is serialized only
                ' if situationVersionTimeSpecified is also True.
                Me.RaisePropertyChanged("situationVersionTime")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property situationVersionTimeSpecified() As Boolean
            Get
                Return Me.situationVersionTimeFieldSpecified
            End Get
            Set
                Me.situationVersionTimeFieldSpecified = value
                Me.RaisePropertyChanged("situationVersionTimeSpecified")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property headerInformation() As HeaderInformation
            Get
                Return Me.headerInformationField
            End Get
            Set
                Me.headerInformationField = value
                Me.RaisePropertyChanged("headerInformation")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("situationRecord", Order:=3)>  _
        Public Property situationRecord() As SituationRecord()
            Get
                Return Me.situationRecordField
            End Get
            Set
                ' Only replacing the whole array raises this event. Adding or swapping records
                ' inside the existing array notifies no one.
                Me.situationRecordField = value
                Me.RaisePropertyChanged("situationRecord")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("relatedSituation", IsNullable:=True, Order:=4)>  _
        Public Property relatedSituation() As SituationReference()
            Get
                Return Me.relatedSituationField
            End Get
            Set
                Me.relatedSituationField = value
                Me.RaisePropertyChanged("relatedSituation")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=5)>  _
        Public Property informationManager() As InternationalIdentifier
            Get
                Return Me.informationManagerField
            End Get
            Set
                Me.informationManagerField = value
                Me.RaisePropertyChanged("informationManager")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=6)>  _
        Public Property situationSummary() As SituationRecord
            Get
                Return Me.situationSummaryField
            End Get
            Set
                Me.situationSummaryField = value
                Me.RaisePropertyChanged("situationSummary")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=7)>  _
        Public Property _situationExtension() As _ExtensionType
            Get
                Return Me._situationExtensionField
            End Get
            Set
                Me._situationExtensionField = value
                Me.RaisePropertyChanged("_situationExtension")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property id() As String
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
                Me.RaisePropertyChanged("id")
            End Set
        End Property
        
        ''' <summary>
        ''' Situation inherits no type here, so it implements INotifyPropertyChanged and declares
        ''' the event itself, unlike the record classes above.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Protected, so subclasses can raise the event through it. RaiseEvent does nothing when no
        ''' handler is attached, so the setters behave the same with or without subscribers.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Creates a fresh PropertyChangedEventArgs per call, with this object as sender, so
            ' handlers shared across instances can tell which one changed.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>  _
    Public Class HeaderInformation
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Confidentiality wrapper written first in the header (Order 0). HeaderInformation belongs
        ''' to the common schema namespace, not the situation one.
        ''' </summary>
        Private confidentialityField As _ConfidentialityValueEnum
        
        ''' <summary>
        ''' Each channel becomes its own allowedDeliveryChannel element. With IsNullable True, a
        ''' Nothing item is written as a nil element, keeping the count and positions of items on a
        ''' round trip.
        ''' </summary>
        Private allowedDeliveryChannelField() As _InformationDeliveryServicesEnum
        
        ''' <summary>
        ''' Status wrapper written after the delivery channels (Order 2).
        ''' </summary>
        Private informationStatusField As _InformationStatusEnum
        
        Private _headerInformationExtensionField As _ExtensionType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property confidentiality() As _ConfidentialityValueEnum
            Get
                Return Me.confidentialityField
            End Get
            Set
                Me.confidentialityField = value
                Me.RaisePropertyChanged("confidentiality")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("allowedDeliveryChannel", IsNullable:=True, Order:=1)>  _
        Public Property allowedDeliveryChannel() As _InformationDeliveryServicesEnum()
            Get
                Return Me.allowedDeliveryChannelField
            End Get
            Set
                ' Stores the array reference as given. Later edits to its items raise no event.
                Me.allowedDeliveryChannelField = value
                Me.RaisePropertyChanged("allowedDeliveryChannel")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property informationStatus() As _InformationStatusEnum
            Get
                Return Me.informationStatusField
            End Get
            Set
                Me.informationStatusField = value
                Me.RaisePropertyChanged("informationStatus")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property _headerInformationExtension() As _ExtensionType
            Get
                Return Me._headerInformationExtensionField
            End Get
            Set
                Me._headerInformationExtensionField = value
                Me.RaisePropertyChanged("_headerInformationExtension")
            End Set
        End Property
        
        ''' <summary>
        ''' HeaderInformation declares its own event as well, so listeners must subscribe to the
        ''' header object directly; changes inside it do not surface through the owning Situation.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Same protected pattern as in Situation: a no-op without handlers, and one new argument
        ''' object per change.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>  _
    Public Class _InformationDeliveryServicesEnum
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Written as an attribute on the same element whose text comes from Value. One element can
        ''' therefore carry both a listed value and an extension string, and a Nothing string omits
        ''' the attribute.
        ''' </summary>
        Private _extendedValueField As String
        
        ''' <summary>
        ''' XmlText maps this value to the text content of the element, so the wrapper reads as a
        ''' single element with the value as its text.
        ''' </summary>
        Private valueField As InformationDeliveryServicesEnum
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property _extendedValue() As String
            Get
                Return Me._extendedValueField
            End Get
            Set
                Me._extendedValueField = value
                Me.RaisePropertyChanged("_extendedValue")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As InformationDeliveryServicesEnum
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
                ' The raised name is "Value", matching the property name and not the XML text it
                ' maps to.
                Me.RaisePropertyChanged("Value")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>  _
    Public Class _InformationStatusEnum
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Optional extension string for the information status, carried as an attribute beside the
        ''' text value. It is left out while Nothing.
        ''' </summary>
        Private _extendedValueField As String
        
        ''' <summary>
        ''' Text content of the informationStatus element. The wrapper gives a bare value an element
        ''' of its own, so the extension attribute has somewhere to sit.
        ''' </summary>
        Private valueField As InformationStatusEnum
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property _extendedValue() As String
            Get
                Return Me._extendedValueField
            End Get
            Set
                Me._extendedValueField = value
                Me.RaisePropertyChanged("_extendedValue")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As InformationStatusEnum
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
                ' Every assignment raises the event, including assigning the value the field
                ' already holds.
                Me.RaisePropertyChanged("Value")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/alertCLocationCodeTableExtension")>  _
    Public Class _LocationCodeSubTypeEnum
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Extension attribute for the location code subtype. This wrapper and the two after it are
        ''' mapped to the location code table extension namespace, not the common one.
        ''' </summary>
        Private _extendedValueField As String
        
        ''' <summary>
        ''' Text content of the subtype element, mapped through XmlText as in the other wrappers.
        ''' </summary>
        Private valueField As LocationCodeSubTypeEnum
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property _extendedValue() As String
            Get
                Return Me._extendedValueField
            End Get
            Set
                Me._extendedValueField = value
                Me.RaisePropertyChanged("_extendedValue")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As LocationCodeSubTypeEnum
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
                ' The value is stored before notifying, so a handler reading Value gets the new
                ' subtype.
                Me.RaisePropertyChanged("Value")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Private to this wrapper's event. A listener on an owning object is not told when this
        ''' value changes.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/alertCLocationCodeTableExtension")>  _
    Public Class _LocationCodeTypeEnum
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Extension attribute for the location code type. A Nothing value writes no attribute, so
        ''' an element read back without it leaves the field Nothing.
        ''' </summary>
        Private _extendedValueField As String
        
        ''' <summary>
        ''' Text content of the location code type element.
        ''' </summary>
        Private valueField As LocationCodeTypeEnum
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property _extendedValue() As String
            Get
                Return Me._extendedValueField
            End Get
            Set
                Me._extendedValueField = value
                Me.RaisePropertyChanged("_extendedValue")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As LocationCodeTypeEnum
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
                ' Raised after storing, with the name "Value", like every wrapper in this file.
                Me.RaisePropertyChanged("Value")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/alertCLocationCodeTableExtension")>  _
    Public Class _LocationCodeClassTypeEnum
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Extension attribute for the location code class type, omitted from the XML while
        ''' Nothing.
        ''' </summary>
        Private _extendedValueField As String
        
        ''' <summary>
        ''' Text content of the class type element, read and written through the XmlText mapping on
        ''' Value.
        ''' </summary>
        Private valueField As LocationCodeClassTypeEnum
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property _extendedValue() As String
            Get
                Return Me._extendedValueField
            End Get
            Set
                Me._extendedValueField = value
                Me.RaisePropertyChanged("_extendedValue")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As LocationCodeClassTypeEnum
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
                ' Notifies after the store. Setting the same value again still raises the event.
                Me.RaisePropertyChanged("Value")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Each raise builds new event arguments with this wrapper as the sender, so a handler
            ' attached to several wrappers can tell which one changed.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
End Namespace
