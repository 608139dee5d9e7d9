' Maps XML elements of a road traffic data exchange schema onto mutable classes that XmlSerializer
' reads and writes, one class per schema type. Each enumeration is held in a small wrapper class
' that carries the value as element text plus an optional string attribute. The measurement and
' vehicle classes nest these wrappers, arrays and further element types in a fixed element order.
' Every setter stores its value and then raises PropertyChanged with the property's own name.
' Optional numeric elements come with a companion Specified flag, and the caller must keep that
' flag in step with the number.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Xml.Serialization

Namespace BRARIVONorwayService
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>  _
    Public Class _ComputationMethodEnum
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Serialized as an XML attribute on the wrapper's own element rather than as a child
        ''' element; while it is Nothing, XmlSerializer leaves the attribute out.
        ''' </summary>
        Private _extendedValueField As String
        
        ''' <summary>
        ''' Holds the element's text content. Because it is a value type it is always present, so a
        ''' wrapper whose Value was never assigned holds the enum's zero value, and that is what
        ''' gets written.
        ''' </summary>
        Private valueField As ComputationMethodEnum
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property _extendedValue() As String
            Get
                ' Returns the stored string as is; nothing here trims or checks it against Value.
                Return Me._extendedValueField
            End Get
            Set
                ' The field is assigned before the event is raised, so a handler that reads the
                ' property back sees the new string.
                Me._extendedValueField = value
                ' The event is raised on every assignment, even when the same value is assigned
                ' again, so handlers cannot use it alone to detect a real change.
                Me.RaisePropertyChanged("_extendedValue")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As ComputationMethodEnum
            Get
                ' Returns the enum held in the field. The XmlText mapping means the serializer
                ' reads and writes this as the element's inner text instead of as a child element.
                Return Me.valueField
            End Get
            Set
                ' A value outside the enum's declared members can still be stored here, because
                ' the setter does no range check.
                Me.valueField = value
                ' The name passed must match the property name exactly, because binding code
                ' matches notifications by string.
                Me.RaisePropertyChanged("Value")
            End Set
        End Property
        
        ''' <summary>
        ''' VB's RaiseEvent does nothing when no handler is attached, so an unobserved instance pays
        ''' only for the event-args allocation on each set.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Protected so that a derived class can raise notifications for its own members through
        ''' the same event.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Passing Me as sender lets one handler serve many instances and tell them apart.
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/roadTrafficData")>  _
    Public Class MeasurementSpecificCharacteristics
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' As a Single, 0 is both the unset default and a legal reading; only
        ''' accuracyFieldSpecified tells the two apart in the XML.
        ''' </summary>
        Private accuracyField As Single
        
        ''' <summary>
        ''' XmlSerializer writes the accuracy element only while this is True, and it sets this to
        ''' True when it reads that element.
        ''' </summary>
        Private accuracyFieldSpecified As Boolean
        
        ''' <summary>
        ''' Reference-typed, so Nothing simply omits the element and no Specified flag is needed.
        ''' </summary>
        Private computationMethodField As _ComputationMethodEnum
        
        ''' <summary>
        ''' Paired with defaultMeasurementHeightFieldSpecified in the same way as accuracy is paired
        ''' with its flag.
        ''' </summary>
        Private defaultMeasurementHeightField As Single
        
        Private defaultMeasurementHeightFieldSpecified As Boolean
        
        ''' <summary>
        ''' A wrapper type mapped to a different schema namespace; the serializer takes that
        ''' namespace from the wrapper's own XmlType attribute.
        ''' </summary>
        Private measurementSideField As _DirectionEnum
        
        ''' <summary>
        ''' Written only while periodFieldSpecified is True.
        ''' </summary>
        Private periodField As Single
        
        Private periodFieldSpecified As Boolean
        
        ''' <summary>
        ''' Written only while smoothingFactorFieldSpecified is True.
        ''' </summary>
        Private smoothingFactorField As Single
        
        Private smoothingFactorFieldSpecified As Boolean
        
        Private specificMeasurementValueTypeField As _MeasuredOrDerivedDataTypeEnum
        
        ''' <summary>
        ''' A nested object with its own PropertyChanged event; edits made inside it raise that
        ''' event, not this class's.
        ''' </summary>
        Private specificVehicleCharacteristicsField As VehicleCharacteristics
        
        ''' <summary>
        ''' Serialized as repeated specificLane elements placed directly in this element, with no
        ''' wrapping list element.
        ''' </summary>
        Private specificLaneField() As Lane
        
        Private axleCharacteristicsField As AxleCharacteristics
        
        ''' <summary>
        ''' The last element in the sequence, so any extension content follows all the standard
        ''' children.
        ''' </summary>
        Private _measurementSpecificCharacteristicsExtensionField As _ExtensionType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property accuracy() As Single
            Get
                ' Returns the stored number even while accuracySpecified is False, so a reader
                ' must check the flag before treating 0 as a real value.
                Return Me.accuracyField
            End Get
            Set
                ' Assigning here does not touch accuracySpecified. For example, setting accuracy
                ' to 2.5 while the flag stays False serializes no accuracy element at all.
                Me.accuracyField = value
                Me.RaisePropertyChanged("accuracy")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property accuracySpecified() As Boolean
            Get
                ' XmlIgnore keeps the flag itself out of the XML; XmlSerializer links it to
                ' accuracy by the name plus the "Specified" suffix.
                Return Me.accuracyFieldSpecified
            End Get
            Set
                ' Clearing the flag drops the element on the next serialize but keeps the stored
                ' number in memory.
                Me.accuracyFieldSpecified = value
                Me.RaisePropertyChanged("accuracySpecified")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property computationMethod() As _ComputationMethodEnum
            Get
                ' Order 1 makes this the second child element. Once any member carries an Order,
                ' XmlSerializer requires it on every element member, and reading expects the same
                ' sequence.
                Return Me.computationMethodField
            End Get
            Set
                ' Assigning Nothing removes the element from later output.
                Me.computationMethodField = value
                Me.RaisePropertyChanged("computationMethod")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property defaultMeasurementHeight() As Single
            Get
                ' Meaningful only while defaultMeasurementHeightSpecified is True.
                Return Me.defaultMeasurementHeightField
            End Get
            Set
                Me.defaultMeasurementHeightField = value
                Me.RaisePropertyChanged("defaultMeasurementHeight")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property defaultMeasurementHeightSpecified() As Boolean
            Get
                Return Me.defaultMeasurementHeightFieldSpecified
            End Get
            Set
                ' Must be set to True alongside defaultMeasurementHeight, or the height is kept in
                ' memory but never written.
                Me.defaultMeasurementHeightFieldSpecified = value
                Me.RaisePropertyChanged("defaultMeasurementHeightSpecified")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property measurementSide() As _DirectionEnum
            Get
                ' Nothing here omits the element; a non-Nothing wrapper is always written,
                ' together with its optional attribute.
                Return Me.measurementSideField
            End Get
            Set
                Me.measurementSideField = value
                Me.RaisePropertyChanged("measurementSide")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property period() As Single
            Get
                Return Me.periodField
            End Get
            Set
                ' Assigning here leaves periodSpecified unchanged, so a new instance still writes
                ' no period until the flag is set.
                Me.periodField = value
                Me.RaisePropertyChanged("period")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property periodSpecified() As Boolean
            Get
                Return Me.periodFieldSpecified
            End Get
            Set
                ' Deserialization sets this to True only when a period element is present, so
                ' False after reading means the element was absent.
                Me.periodFieldSpecified = value
                Me.RaisePropertyChanged("periodSpecified")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=5)>  _
        Public Property smoothingFactor() As Single
            Get
                Return Me.smoothingFactorField
            End Get
            Set
                ' Assigning here leaves smoothingFactorSpecified unchanged, just as with the other
                ' optional numbers.
                Me.smoothingFactorField = value
                Me.RaisePropertyChanged("smoothingFactor")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property smoothingFactorSpecified() As Boolean
            Get
                Return Me.smoothingFactorFieldSpecified
            End Get
            Set
                ' With the flag False, the stored factor is neither written nor lost.
                Me.smoothingFactorFieldSpecified = value
                Me.RaisePropertyChanged("smoothingFactorSpecified")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=6)>  _
        Public Property specificMeasurementValueType() As _MeasuredOrDerivedDataTypeEnum
            Get
                ' Reference-typed wrapper, so leaving it Nothing is how the element is left out.
                Return Me.specificMeasurementValueTypeField
            End Get
            Set
                Me.specificMeasurementValueTypeField = value
                Me.RaisePropertyChanged("specificMeasurementValueType")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=7)>  _
        Public Property specificVehicleCharacteristics() As VehicleCharacteristics
            Get
                ' Returns the shared instance rather than a copy, so changes made through it reach
                ' every holder of the same reference.
                Return Me.specificVehicleCharacteristicsField
            End Get
            Set
                Me.specificVehicleCharacteristicsField = value
                Me.RaisePropertyChanged("specificVehicleCharacteristics")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("specificLane", IsNullable:=true, Order:=8)>  _
        Public Property specificLane() As Lane()
            Get
                ' Returns the array itself, so editing its entries bypasses this setter and raises
                ' no PropertyChanged; only replacing the whole array notifies.
                Return Me.specificLaneField
            End Get
            Set
                ' IsNullable true means a Nothing entry is written as an empty specificLane
                ' element marked xsi:nil. A Nothing array writes no specificLane elements at all.
                Me.specificLaneField = value
                Me.RaisePropertyChanged("specificLane")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=9)>  _
        Public Property axleCharacteristics() As AxleCharacteristics
            Get
                ' Nothing omits the element.
                Return Me.axleCharacteristicsField
            End Get
            Set
                Me.axleCharacteristicsField = value
                Me.RaisePropertyChanged("axleCharacteristics")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=10)>  _
        Public Property _measurementSpecificCharacteristicsExtension() As _ExtensionType
            Get
                Return Me._measurementSpecificCharacteristicsExtensionField
            End Get
            Set
                ' Order 10 keeps the extension after axleCharacteristics, matching the schema
                ' sequence that readers expect.
                Me._measurementSpecificCharacteristicsExtensionField = value
                Me.RaisePropertyChanged("_measurementSpecificCharacteristicsExtension")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' The same notification path as the wrapper classes: the field is already updated
            ' before handlers run.
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/locationReferencing")>  _
    Public Class _DirectionEnum
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private _extendedValueField As String
        
        Private valueField As DirectionEnum
        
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
        Public Property Value() As DirectionEnum
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
                Me.RaisePropertyChanged("Value")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>  _
    Public Class VehicleCharacteristics
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Serialized as repeated fuelType elements without an enclosing list element. Each entry
        ''' is its own wrapper, so each can carry its own attribute.
        ''' </summary>
        Private fuelTypeField() As _FuelTypeEnum
        
        Private loadTypeField As _LoadTypeEnum
        
        Private vehicleEquipmentField As _VehicleEquipmentEnum
        
        ''' <summary>
        ''' Each entry becomes one vehicleType element, in the order the array holds them.
        ''' </summary>
        Private vehicleTypeField() As _VehicleTypeEnum
        
        Private vehicleUsageField As _VehicleUsageEnum
        
        ''' <summary>
        ''' Kept as a String even though the serializer maps it to a non-negative integer type, so
        ''' this class does no numeric conversion or range check. For example, "12" stays the text
        ''' "12".
        ''' </summary>
        Private yearOfFirstRegistrationField As String
        
        ''' <summary>
        ''' This array and the five characteristic arrays after it are flattened into repeated
        ''' elements, one per entry, each under its own element name.
        ''' </summary>
        Private grossWeightCharacteristicField() As GrossWeightCharacteristic
        
        Private heightCharacteristicField() As HeightCharacteristic
        
        Private lengthCharacteristicField() As LengthCharacteristic
        
        Private widthCharacteristicField() As WidthCharacteristic
        
        Private heaviestAxleWeightCharacteristicField() As HeaviestAxleWeightCharacteristic
        
        Private numberOfAxlesCharacteristicField() As NumberOfAxlesCharacteristic
        
        ''' <summary>
        ''' Nothing omits the emissions element.
        ''' </summary>
        Private emissionsField As Emissions
        
        Private _vehicleCharacteristicsExtensionField As _ExtensionType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("fuelType", IsNullable:=true, Order:=0)>  _
        Public Property fuelType() As _FuelTypeEnum()
            Get
                ' Returns the live array, so writing to one of its entries raises no notification.
                Return Me.fuelTypeField
            End Get
            Set
                ' A Nothing entry in the assigned array is written as an xsi:nil fuelType element
                ' rather than being skipped.
                Me.fuelTypeField = value
                Me.RaisePropertyChanged("fuelType")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property loadType() As _LoadTypeEnum
            Get
                Return Me.loadTypeField
            End Get
            Set
                ' Order 1 puts loadType after every fuelType element, so fuelType elements cannot
                ' be mixed in after it.
                Me.loadTypeField = value
                Me.RaisePropertyChanged("loadType")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property vehicleEquipment() As _VehicleEquipmentEnum
            Get
                Return Me.vehicleEquipmentField
            End Get
            Set
                ' Reference-typed, so only Nothing leaves the element out.
                Me.vehicleEquipmentField = value
                Me.RaisePropertyChanged("vehicleEquipment")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("vehicleType", IsNullable:=true, Order:=3)>  _
        Public Property vehicleType() As _VehicleTypeEnum()
            Get
                Return Me.vehicleTypeField
            End Get
            Set
                ' Replacing the array raises one notification for the whole collection, however
                ' many entries change.
                Me.vehicleTypeField = value
                Me.RaisePropertyChanged("vehicleType")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property vehicleUsage() As _VehicleUsageEnum
            Get
                Return Me.vehicleUsageField
            End Get
            Set
                ' Nothing omits vehicleUsage; no Specified flag is used for wrapper types.
                Me.vehicleUsageField = value
                Me.RaisePropertyChanged("vehicleUsage")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=5)>  _
        Public Property yearOfFirstRegistration() As String
            Get
                Return Me.yearOfFirstRegistrationField
            End Get
            Set
                ' The string is stored as given. Text that is not a non-negative integer passes
                ' this setter unchanged, and no check is done in this class.
                Me.yearOfFirstRegistrationField = value
                Me.RaisePropertyChanged("yearOfFirstRegistration")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("grossWeightCharacteristic", IsNullable:=true, Order:=6)>  _
        Public Property grossWeightCharacteristic() As GrossWeightCharacteristic()
            Get
                Return Me.grossWeightCharacteristicField
            End Get
            Set
                ' On read, all consecutive grossWeightCharacteristic elements are gathered into
                ' one array before the setter stores it.
                Me.grossWeightCharacteristicField = value
                Me.RaisePropertyChanged("grossWeightCharacteristic")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("heightCharacteristic", IsNullable:=true, Order:=7)>  _
        Public Property heightCharacteristic() As HeightCharacteristic()
            Get
                Return Me.heightCharacteristicField
            End Get
            Set
                ' Assigning an empty array and assigning Nothing both produce no
                ' heightCharacteristic elements.
                Me.heightCharacteristicField = value
                Me.RaisePropertyChanged("heightCharacteristic")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("lengthCharacteristic", IsNullable:=true, Order:=8)>  _
        Public Property lengthCharacteristic() As LengthCharacteristic()
            Get
                Return Me.lengthCharacteristicField
            End Get
            Set
                ' Null entries are written as nil lengthCharacteristic elements, because
                ' IsNullable is true.
                Me.lengthCharacteristicField = value
                Me.RaisePropertyChanged("lengthCharacteristic")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("widthCharacteristic", IsNullable:=true, Order:=9)>  _
        Public Property widthCharacteristic() As WidthCharacteristic()
            Get
                Return Me.widthCharacteristicField
            End Get
            Set
                ' Order 9 places width entries after all length entries.
                Me.widthCharacteristicField = value
                Me.RaisePropertyChanged("widthCharacteristic")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("heaviestAxleWeightCharacteristic", IsNullable:=true, Order:=10)>  _
        Public Property heaviestAxleWeightCharacteristic() As HeaviestAxleWeightCharacteristic()
            Get
                Return Me.heaviestAxleWeightCharacteristicField
            End Get
            Set
                ' Flattened the same way as the other characteristic arrays, under the name
                ' heaviestAxleWeightCharacteristic.
                Me.heaviestAxleWeightCharacteristicField = value
                Me.RaisePropertyChanged("heaviestAxleWeightCharacteristic")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("numberOfAxlesCharacteristic", IsNullable:=true, Order:=11)>  _
        Public Property numberOfAxlesCharacteristic() As NumberOfAxlesCharacteristic()
            Get
                Return Me.numberOfAxlesCharacteristicField
            End Get
            Set
                ' Order 11 puts these entries after the heaviest-axle entries and before
                ' emissions.
                Me.numberOfAxlesCharacteristicField = value
                Me.RaisePropertyChanged("numberOfAxlesCharacteristic")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=12)>  _
        Public Property emissions() As Emissions
            Get
                Return Me.emissionsField
            End Get
            Set
                ' A nested object; changes made inside it raise its own event, not this class's.
                Me.emissionsField = value
                Me.RaisePropertyChanged("emissions")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=13)>  _
        Public Property _vehicleCharacteristicsExtension() As _ExtensionType
            Get
                Return Me._vehicleCharacteristicsExtensionField
            End Get
            Set
                ' Order 13 makes the extension the final child, after emissions.
                Me._vehicleCharacteristicsExtensionField = value
                Me.RaisePropertyChanged("_vehicleCharacteristicsExtension")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Each VehicleCharacteristics instance raises its own event, so a parent holding this
            ' object is not told when its members change.
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>  _
    Public Class _FuelTypeEnum
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Written as an attribute beside each fuelType value; entries in a fuelType array carry
        ''' separate attribute values.
        ''' </summary>
        Private _extendedValueField As String
        
        ''' <summary>
        ''' Written as the text of one fuelType element.
        ''' </summary>
        Private valueField As FuelTypeEnum
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property _extendedValue() As String
            Get
                Return Me._extendedValueField
            End Get
            Set
                ' Assigning Nothing removes the attribute from that element's output.
                Me._extendedValueField = value
                Me.RaisePropertyChanged("_extendedValue")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As FuelTypeEnum
            Get
                Return Me.valueField
            End Get
            Set
                ' No check is made against the enum's declared members before storing.
                Me.valueField = value
                Me.RaisePropertyChanged("Value")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Like the other wrappers, this raises on every set, whether or not the value changed.
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>  _
    Public Class _LoadTypeEnum
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Serialized as an attribute of the loadType element.
        ''' </summary>
        Private _extendedValueField As String
        
        Private valueField As LoadTypeEnum
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property _extendedValue() As String
            Get
                Return Me._extendedValueField
            End Get
            Set
                ' The field is updated before notification, so handlers read the new attribute
                ' text.
                Me._extendedValueField = value
                Me.RaisePropertyChanged("_extendedValue")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As LoadTypeEnum
            Get
                Return Me.valueField
            End Get
            Set
                ' Stored as the element text of loadType.
                Me.valueField = value
                Me.RaisePropertyChanged("Value")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Sender is this wrapper, not the VehicleCharacteristics that holds it.
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>  _
    Public Class _VehicleEquipmentEnum
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Serialized as an attribute of the vehicleEquipment element.
        ''' </summary>
        Private _extendedValueField As String
        
        Private valueField As VehicleEquipmentEnum
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property _extendedValue() As String
            Get
                Return Me._extendedValueField
            End Get
            Set
                ' Nothing leaves the attribute out while Value is still written.
                Me._extendedValueField = value
                Me.RaisePropertyChanged("_extendedValue")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As VehicleEquipmentEnum
            Get
                Return Me.valueField
            End Get
            Set
                ' The text is always written, even if this was never assigned, in which case it is
                ' the enum's zero value.
                Me.valueField = value
                Me.RaisePropertyChanged("Value")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' A handler on the wrapper sees changes made to it; the holding VehicleCharacteristics
            ' raises nothing for them.
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
End Namespace
