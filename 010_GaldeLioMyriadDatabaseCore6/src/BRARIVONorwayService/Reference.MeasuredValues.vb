' Defines XML-serializable holders for measured quantities: traffic counts and densities, speeds,
' temperatures, pressures, distances, directions, concentrations and visibility. Each holder pairs
' one typed reading with an optional extension element. XmlSerializer drives the mapping: the
' XmlType attribute on each class fixes its XML namespace, and the Order value on each property
' fixes the element sequence. Most value classes derive from DataValue and report changes through
' an inherited RaisePropertyChanged, while the two enum wrappers and Visibility implement
' INotifyPropertyChanged themselves. Readings reach callers by nesting: VisibilityInformation
' holds a Visibility, which holds an IntegerMetreDistanceValue, and DirectionCompassValue holds a
' _DirectionCompassEnum that wraps the enum itself.
Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace BRARIVONorwayService
    
    ''' <summary>
    ''' Wraps a TrafficStatusEnum so that one XML element can carry the enum as its text content
    ''' plus an optional _extendedValue attribute. The XmlType namespace places the type in the
    ''' road-traffic data namespace. Changing that namespace changes how its element is qualified,
    ''' and documents written under the old namespace would then no longer match on reading.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/roadTrafficData")>  _
    Public Class _TrafficStatusEnum
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Written as an XML attribute beside the enum text. When it is Nothing, XmlSerializer
        ''' writes no attribute at all, so an instance carries the extended value only when one has
        ''' been assigned.
        ''' </summary>
        Private _extendedValueField As String
        
        ''' <summary>
        ''' Holds the enum parsed from the element text. As a value type it starts at the enum's
        ''' zero value, so a freshly created wrapper that is never assigned still serializes some
        ''' member rather than nothing.
        ''' </summary>
        Private valueField As TrafficStatusEnum
        
        ''' <summary>
        ''' Property names serve as the XML names, leading underscore included. Renaming this
        ''' property renames the attribute in every document it reads or writes.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property _extendedValue() As String
            Get
                Return Me._extendedValueField
            End Get
            Set
                Me._extendedValueField = value
                ' Raised on every assignment, even when the new value equals the old one.
                ' Listeners therefore receive notifications that change nothing and should not
                ' rely on one notification meaning a real change.
                Me.RaisePropertyChanged("_extendedValue")
            End Set
        End Property
        
        ''' <summary>
        ''' XmlText maps the enum to the element's character content. On output XmlSerializer writes
        ''' the text mapped for the current member, and on input it throws when the text matches no
        ''' member of TrafficStatusEnum.
        ''' </summary>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As TrafficStatusEnum
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
                Me.RaisePropertyChanged("Value")
            End Set
        End Property
        
        ''' <summary>
        ''' Declared directly here because this wrapper derives straight from Object and has no base
        ''' class to inherit the event from. If no handler is attached, VB's RaiseEvent does
        ''' nothing, so no null check is needed before raising.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Passes the given string through unchanged. A misspelled name therefore reaches listeners
        ''' as a property that does not exist, and binding code keyed on names will quietly miss the
        ''' update.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' A DataValue carrying a vehicle density count and an optional extension. The count is typed
    ''' String because the nonNegativeInteger schema type maps to text. For example,
    ''' &lt;densityOfVehicles&gt;42&lt;/densityOfVehicles&gt; arrives as the string "42" and must be
    ''' parsed before any arithmetic.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/roadTrafficData")>  _
    Public Class TrafficDensityValue
        Inherits DataValue
        
        Private densityOfVehiclesField As String
        
        Private _trafficDensityValueExtensionField As _ExtensionType
        
        ''' <summary>
        ''' Order 0 and 1 make the count precede the extension in the output. XmlSerializer requires
        ''' an Order on every element member once any member of the class uses one, so any property
        ''' added to these classes needs its own Order value.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=0)>  _
        Public Property densityOfVehicles() As String
            Get
                Return Me.densityOfVehiclesField
            End Get
            Set
                Me.densityOfVehiclesField = value
                ' RaisePropertyChanged is not declared in this class, so it resolves to the member
                ' inherited from DataValue, and notifications go out through that base class's
                ' event.
                Me.RaisePropertyChanged("densityOfVehicles")
            End Set
        End Property
        
        ''' <summary>
        ''' The extension is a reference type. When it is Nothing, XmlSerializer omits the element
        ''' entirely, which keeps the extension optional on output.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property _trafficDensityValueExtension() As _ExtensionType
            Get
                Return Me._trafficDensityValueExtensionField
            End Get
            Set
                Me._trafficDensityValueExtensionField = value
                Me.RaisePropertyChanged("_trafficDensityValueExtension")
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Same shape as TrafficDensityValue, but it carries pcuFlowRate. Because the rate is kept as
    ''' text, comparing two rates as strings puts "900" after "1200". Convert both values to numbers
    ''' before ordering or summing them.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/roadTrafficData")>  _
    Public Class PcuFlowValue
        Inherits DataValue
        
        Private pcuFlowRateField As String
        
        Private _pcuFlowValueExtensionField As _ExtensionType
        
        ''' <summary>
        ''' nonNegativeInteger has no upper bound in the schema type. A rate beyond the Int32 range
        ''' needs Long or Decimal when parsed, or the conversion will overflow.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=0)>  _
        Public Property pcuFlowRate() As String
            Get
                Return Me.pcuFlowRateField
            End Get
            Set
                Me.pcuFlowRateField = value
                Me.RaisePropertyChanged("pcuFlowRate")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property _pcuFlowValueExtension() As _ExtensionType
            Get
                Return Me._pcuFlowValueExtensionField
            End Get
            Set
                Me._pcuFlowValueExtensionField = value
                Me.RaisePropertyChanged("_pcuFlowValueExtension")
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Carries a duration as Single beside its optional extension. The class fixes no unit, so
    ''' callers must agree on the unit among themselves.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/roadTrafficData")>  _
    Public Class DurationValue
        Inherits DataValue
        
        ''' <summary>
        ''' Single is a value type, so an absent duration element leaves this field at 0, and a
        ''' missing reading cannot be told apart from a reading of zero.
        ''' </summary>
        Private durationField As Single
        
        Private _durationValueExtensionField As _ExtensionType
        
        ''' <summary>
        ''' Single keeps about seven significant digits. For example, an assigned 123456789 is held
        ''' and written back as 123456792.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property duration() As Single
            Get
                Return Me.durationField
            End Get
            Set
                Me.durationField = value
                Me.RaisePropertyChanged("duration")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property _durationValueExtension() As _ExtensionType
            Get
                Return Me._durationValueExtensionField
            End Get
            Set
                Me._durationValueExtensionField = value
                Me.RaisePropertyChanged("_durationValueExtension")
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Holds one timestamp. XmlSerializer writes a Date as xs:dateTime text whose suffix depends on
    ''' the value's Kind: Utc values end in Z, Local values gain the machine's offset, and
    ''' Unspecified values carry no offset.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/roadTrafficData")>  _
    Public Class DateTimeValue
        Inherits DataValue
        
        ''' <summary>
        ''' An absent element leaves the default Date value, so a missing timestamp reads as the
        ''' earliest representable date rather than as Nothing.
        ''' </summary>
        Private dateTimeField As Date
        
        Private _dateTimeValueExtensionField As _ExtensionType
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property dateTime() As Date
            Get
                Return Me.dateTimeField
            End Get
            Set
                Me.dateTimeField = value
                Me.RaisePropertyChanged("dateTime")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property _dateTimeValueExtension() As _ExtensionType
            Get
                Return Me._dateTimeValueExtensionField
            End Get
            Set
                Me._dateTimeValueExtensionField = value
                Me.RaisePropertyChanged("_dateTimeValueExtension")
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' A daily vehicle count in the road-traffic namespace. Its vehicleFlowRate element shares a
    ''' local name with VehicleFlowValue's, but the two are qualified by different XML namespaces,
    ''' so one cannot be read in place of the other.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/roadTrafficData")>  _
    Public Class DailyTrafficFlowValue
        Inherits DataValue
        
        Private vehicleFlowRateField As String
        
        Private _dailyTrafficFlowValueExtensionField As _ExtensionType
        
        ''' <summary>
        ''' Kept as nonNegativeInteger text like the other count holders here. The setter stores any
        ''' string as given, with no parsing or range check.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=0)>  _
        Public Property vehicleFlowRate() As String
            Get
                Return Me.vehicleFlowRateField
            End Get
            Set
                Me.vehicleFlowRateField = value
                Me.RaisePropertyChanged("vehicleFlowRate")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property _dailyTrafficFlowValueExtension() As _ExtensionType
            Get
                Return Me._dailyTrafficFlowValueExtensionField
            End Get
            Set
                Me._dailyTrafficFlowValueExtensionField = value
                Me.RaisePropertyChanged("_dailyTrafficFlowValueExtension")
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Holds an axle count for a flow as nonNegativeInteger text. It follows the same parsing rule
    ''' as the other count holders: values arrive as digit strings and callers convert them.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/roadTrafficData")>  _
    Public Class AxleFlowValue
        Inherits DataValue
        
        Private axleFlowRateField As String
        
        Private _axleFlowValueExtensionField As _ExtensionType
        
        ''' <summary>
        ''' As with the other String counts, Nothing leaves this element out of the output, while an
        ''' empty or non-numeric string is stored as assigned.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=0)>  _
        Public Property axleFlowRate() As String
            Get
                Return Me.axleFlowRateField
            End Get
            Set
                Me.axleFlowRateField = value
                Me.RaisePropertyChanged("axleFlowRate")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property _axleFlowValueExtension() As _ExtensionType
            Get
                Return Me._axleFlowValueExtensionField
            End Get
            Set
                Me._axleFlowValueExtensionField = value
                Me.RaisePropertyChanged("_axleFlowValueExtension")
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' The first holder in the common namespace. Apart from that namespace it matches
    ''' DailyTrafficFlowValue member for member, which is what lets the vehicleFlowRate name appear
    ''' in both without the two colliding.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>  _
    Public Class VehicleFlowValue
        Inherits DataValue
        
        Private vehicleFlowRateField As String
        
        Private _vehicleFlowValueExtensionField As _ExtensionType
        
        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=0)>  _
        Public Property vehicleFlowRate() As String
            Get
                Return Me.vehicleFlowRateField
            End Get
            Set
                Me.vehicleFlowRateField = value
                Me.RaisePropertyChanged("vehicleFlowRate")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property _vehicleFlowValueExtension() As _ExtensionType
            Get
                Return Me._vehicleFlowValueExtensionField
            End Get
            Set
                Me._vehicleFlowValueExtensionField = value
                Me.RaisePropertyChanged("_vehicleFlowValueExtension")
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Temperature as a Single. XmlSerializer formats Single with invariant culture, so 21.5
    ''' appears as 21.5 under any thread culture, and NaN and the infinities are written as NaN, INF
    ''' and -INF.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>  _
    Public Class TemperatureValue
        Inherits DataValue
        
        Private temperatureField As Single
        
        Private _temperatureValueExtensionField As _ExtensionType
        
        ''' <summary>
        ''' No unit or range check is applied in the setter. Any Single, including NaN, is stored
        ''' and later serialized as given.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property temperature() As Single
            Get
                Return Me.temperatureField
            End Get
            Set
                Me.temperatureField = value
                Me.RaisePropertyChanged("temperature")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property _temperatureValueExtension() As _ExtensionType
            Get
                Return Me._temperatureValueExtensionField
            End Get
            Set
                Me._temperatureValueExtensionField = value
                Me.RaisePropertyChanged("_temperatureValueExtension")
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Speed as a Single followed by its optional extension. For example, an instance with speed
    ''' 87.5 and no extension produces a single &lt;speed&gt;87.5&lt;/speed&gt; child, because the
    ''' Nothing extension is skipped.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>  _
    Public Class SpeedValue
        Inherits DataValue
        
        Private speedField As Single
        
        Private _speedValueExtensionField As _ExtensionType
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property speed() As Single
            Get
                Return Me.speedField
            End Get
            Set
                Me.speedField = value
                Me.RaisePropertyChanged("speed")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property _speedValueExtension() As _ExtensionType
            Get
                Return Me._speedValueExtensionField
            End Get
            Set
                Me._speedValueExtensionField = value
                Me.RaisePropertyChanged("_speedValueExtension")
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Pressure as a Single. The setter stores negative or NaN values without complaint, and the
    ''' serializer writes them out as they are.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>  _
    Public Class PressureValue
        Inherits DataValue
        
        Private pressureField As Single
        
        Private _pressureValueExtensionField As _ExtensionType
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property pressure() As Single
            Get
                Return Me.pressureField
            End Get
            Set
                Me.pressureField = value
                Me.RaisePropertyChanged("pressure")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property _pressureValueExtension() As _ExtensionType
            Get
                Return Me._pressureValueExtensionField
            End Get
            Set
                Me._pressureValueExtensionField = value
                Me.RaisePropertyChanged("_pressureValueExtension")
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Holds an intensity as a Single under the millimetresPerHourIntensity element. Like the other
    ''' Single readings, an absent element and an explicit 0 deserialize to the same value.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>  _
    Public Class PrecipitationIntensityValue
        Inherits DataValue
        
        Private millimetresPerHourIntensityField As Single
        
        Private _precipitationIntensityValueExtensionField As _ExtensionType
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property millimetresPerHourIntensity() As Single
            Get
                Return Me.millimetresPerHourIntensityField
            End Get
            Set
                Me.millimetresPerHourIntensityField = value
                Me.RaisePropertyChanged("millimetresPerHourIntensity")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property _precipitationIntensityValueExtension() As _ExtensionType
            Get
                Return Me._precipitationIntensityValueExtensionField
            End Get
            Set
                Me._precipitationIntensityValueExtensionField = value
                Me.RaisePropertyChanged("_precipitationIntensityValueExtension")
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Holds a percentage as a Single with no clamping. Values such as 150 or -5 pass through the
    ''' setter and into the XML unchanged.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>  _
    Public Class PercentageValue
        Inherits DataValue
        
        Private percentageField As Single
        
        Private _percentageValueExtensionField As _ExtensionType
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property percentage() As Single
            Get
                Return Me.percentageField
            End Get
            Set
                Me.percentageField = value
                Me.RaisePropertyChanged("percentage")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property _percentageValueExtension() As _ExtensionType
            Get
                Return Me._percentageValueExtensionField
            End Get
            Set
                Me._percentageValueExtensionField = value
                Me.RaisePropertyChanged("_percentageValueExtension")
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Holds a concentration as a Single. Its shape matches KilogramsConcentrationValue, and only
    ''' the element name written tells a reader which of the two holders produced a value.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>  _
    Public Class MicrogramsConcentrationValue
        Inherits DataValue
        
        Private microgramsConcentrationField As Single
        
        Private _microgramsConcentrationValueExtensionField As _ExtensionType
        
        ''' <summary>
        ''' Order 0 puts the reading first. Any consumer that expects the extension before the
        ''' reading would fail on documents this class writes.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property microgramsConcentration() As Single
            Get
                Return Me.microgramsConcentrationField
            End Get
            Set
                Me.microgramsConcentrationField = value
                Me.RaisePropertyChanged("microgramsConcentration")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property _microgramsConcentrationValueExtension() As _ExtensionType
            Get
                Return Me._microgramsConcentrationValueExtensionField
            End Get
            Set
                Me._microgramsConcentrationValueExtensionField = value
                Me.RaisePropertyChanged("_microgramsConcentrationValueExtension")
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Counterpart of MicrogramsConcentrationValue, differing only in class and element names. Each
    ''' therefore needs its own property in any containing type that offers both.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>  _
    Public Class KilogramsConcentrationValue
        Inherits DataValue
        
        Private kilogramsConcentrationField As Single
        
        Private _kilogramsConcentrationValueExtensionField As _ExtensionType
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property kilogramsConcentration() As Single
            Get
                Return Me.kilogramsConcentrationField
            End Get
            Set
                Me.kilogramsConcentrationField = value
                Me.RaisePropertyChanged("kilogramsConcentration")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property _kilogramsConcentrationValueExtension() As _ExtensionType
            Get
                Return Me._kilogramsConcentrationValueExtensionField
            End Get
            Set
                Me._kilogramsConcentrationValueExtensionField = value
                Me.RaisePropertyChanged("_kilogramsConcentrationValueExtension")
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' A distance kept as nonNegativeInteger text. Visibility uses it for
    ''' minimumVisibilityDistance, so a visibility of 150 arrives as the string "150" rather than as
    ''' a number.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>  _
    Public Class IntegerMetreDistanceValue
        Inherits DataValue
        
        Private integerMetreDistanceField As String
        
        Private _integerMetreDistanceValueExtensionField As _ExtensionType
        
        ''' <summary>
        ''' Only whole digits fit the nonNegativeInteger type. A fractional distance such as 12.5
        ''' belongs in FloatingPointMetreDistanceValue instead.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=0)>  _
        Public Property integerMetreDistance() As String
            Get
                Return Me.integerMetreDistanceField
            End Get
            Set
                Me.integerMetreDistanceField = value
                Me.RaisePropertyChanged("integerMetreDistance")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property _integerMetreDistanceValueExtension() As _ExtensionType
            Get
                Return Me._integerMetreDistanceValueExtensionField
            End Get
            Set
                Me._integerMetreDistanceValueExtensionField = value
                Me.RaisePropertyChanged("_integerMetreDistanceValueExtension")
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Friction as a Single. The setter does not limit the value to any range, and an absent
    ''' element deserializes as 0.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>  _
    Public Class FrictionValue
        Inherits DataValue
        
        Private frictionField As Single
        
        Private _frictionValueExtensionField As _ExtensionType
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property friction() As Single
            Get
                Return Me.frictionField
            End Get
            Set
                Me.frictionField = value
                Me.RaisePropertyChanged("friction")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property _frictionValueExtension() As _ExtensionType
            Get
                Return Me._frictionValueExtensionField
            End Get
            Set
                Me._frictionValueExtensionField = value
                Me.RaisePropertyChanged("_frictionValueExtension")
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Fractional counterpart of IntegerMetreDistanceValue. Its distance is a Single, so 12.5 is
    ''' kept, whereas the integer form accepts only digit strings. Its element is named distance
    ''' rather than after the class.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>  _
    Public Class FloatingPointMetreDistanceValue
        Inherits DataValue
        
        Private distanceField As Single
        
        Private _floatingPointMetreDistanceValueExtensionField As _ExtensionType
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property distance() As Single
            Get
                Return Me.distanceField
            End Get
            Set
                Me.distanceField = value
                Me.RaisePropertyChanged("distance")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property _floatingPointMetreDistanceValueExtension() As _ExtensionType
            Get
                Return Me._floatingPointMetreDistanceValueExtensionField
            End Get
            Set
                Me._floatingPointMetreDistanceValueExtensionField = value
                Me.RaisePropertyChanged("_floatingPointMetreDistanceValueExtension")
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Holds a compass direction through the _DirectionCompassEnum wrapper, so its directionCompass
    ''' element nests the enum text and an optional _extendedValue attribute. When the wrapper is
    ''' Nothing, the whole directionCompass element is omitted.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>  _
    Public Class DirectionCompassValue
        Inherits DataValue
        
        Private directionCompassField As _DirectionCompassEnum
        
        Private _directionCompassValueExtensionField As _ExtensionType
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property directionCompass() As _DirectionCompassEnum
            Get
                Return Me.directionCompassField
            End Get
            Set
                ' Replacing the wrapper raises a notification here, but assigning Value inside an
                ' existing wrapper raises only the wrapper's own PropertyChanged event, not this
                ' object's.
                Me.directionCompassField = value
                Me.RaisePropertyChanged("directionCompass")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property _directionCompassValueExtension() As _ExtensionType
            Get
                Return Me._directionCompassValueExtensionField
            End Get
            Set
                Me._directionCompassValueExtensionField = value
                Me.RaisePropertyChanged("_directionCompassValueExtension")
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Same pattern as _TrafficStatusEnum, but it lives in the common namespace and wraps
    ''' DirectionCompassEnum. The enum travels as element text and the extended value as an
    ''' attribute.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>  _
    Public Class _DirectionCompassEnum
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private _extendedValueField As String
        
        Private valueField As DirectionCompassEnum
        
        ''' <summary>
        ''' Nothing leaves the attribute out of the XML. Any non-Nothing string, even an empty one,
        ''' is written as an attribute.
        ''' </summary>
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
        
        ''' <summary>
        ''' Text that matches no DirectionCompassEnum member makes deserialization throw, so the
        ''' whole containing document fails to load.
        ''' </summary>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As DirectionCompassEnum
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
                Me.RaisePropertyChanged("Value")
            End Set
        End Property
        
        ''' <summary>
        ''' Declared locally because this wrapper derives directly from Object. It is raised for
        ''' this wrapper's own two properties only.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' A bearing held as nonNegativeInteger text. The setter performs no parsing or range check, so
    ''' whatever string is assigned is stored and serialized.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>  _
    Public Class DirectionBearingValue
        Inherits DataValue
        
        Private directionBearingField As String
        
        Private _directionBearingValueExtensionField As _ExtensionType
        
        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=0)>  _
        Public Property directionBearing() As String
            Get
                Return Me.directionBearingField
            End Get
            Set
                Me.directionBearingField = value
                Me.RaisePropertyChanged("directionBearing")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property _directionBearingValueExtension() As _ExtensionType
            Get
                Return Me._directionBearingValueExtensionField
            End Get
            Set
                Me._directionBearingValueExtensionField = value
                Me.RaisePropertyChanged("_directionBearingValueExtension")
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' An application rate as a Single with its optional extension. The class fixes no unit, and
    ''' the value is stored exactly as assigned.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>  _
    Public Class ApplicationRateValue
        Inherits DataValue
        
        Private applicationRateField As Single
        
        Private _applicationRateValueExtensionField As _ExtensionType
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property applicationRate() As Single
            Get
                Return Me.applicationRateField
            End Get
            Set
                Me.applicationRateField = value
                Me.RaisePropertyChanged("applicationRate")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property _applicationRateValueExtension() As _ExtensionType
            Get
                Return Me._applicationRateValueExtensionField
            End Get
            Set
                Me._applicationRateValueExtensionField = value
                Me.RaisePropertyChanged("_applicationRateValueExtension")
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Derives from WeatherData rather than DataValue and adds one Visibility element before its
    ''' extension. Reading a distance follows visibility, then minimumVisibilityDistance, then
    ''' integerMetreDistance, and either intermediate object may be Nothing when its element was
    ''' absent.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/roadTrafficData")>  _
    Public Class VisibilityInformation
        Inherits WeatherData
        
        Private visibilityField As Visibility
        
        Private _visibilityInformationExtensionField As _ExtensionType
        
        ''' <summary>
        ''' Order 0 and 1 apply only to this class's own members; how they combine with any elements
        ''' declared on WeatherData is decided by that base type.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property visibility() As Visibility
            Get
                Return Me.visibilityField
            End Get
            Set
                Me.visibilityField = value
                ' RaisePropertyChanged resolves to a member inherited from WeatherData, since this
                ' class does not declare one.
                Me.RaisePropertyChanged("visibility")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property _visibilityInformationExtension() As _ExtensionType
            Get
                Return Me._visibilityInformationExtensionField
            End Get
            Set
                Me._visibilityInformationExtensionField = value
                Me.RaisePropertyChanged("_visibilityInformationExtension")
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' A standalone holder that implements INotifyPropertyChanged itself. It raises events only for
    ''' assignments to its own properties, so edits inside the contained IntegerMetreDistanceValue
    ''' do not surface through this object's event.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>  _
    Public Class Visibility
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' A nested DataValue holder rather than a plain number, so the distance keeps its own
        ''' extension element. A Nothing value omits minimumVisibilityDistance from the output.
        ''' </summary>
        Private minimumVisibilityDistanceField As IntegerMetreDistanceValue
        
        Private _visibilityExtensionField As _ExtensionType
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property minimumVisibilityDistance() As IntegerMetreDistanceValue
            Get
                Return Me.minimumVisibilityDistanceField
            End Get
            Set
                Me.minimumVisibilityDistanceField = value
                ' Listeners learn only that the holder reference was replaced. They must subscribe
                ' to the new holder's own event to hear about changes inside it.
                Me.RaisePropertyChanged("minimumVisibilityDistance")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property _visibilityExtension() As _ExtensionType
            Get
                Return Me._visibilityExtensionField
            End Get
            Set
                Me._visibilityExtensionField = value
                Me.RaisePropertyChanged("_visibilityExtension")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Sends the property name as given to every attached handler. With no handlers the call
        ''' does nothing, and during deserialization none are attached yet, so reading a document
        ''' fires no visible events.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
End Namespace
