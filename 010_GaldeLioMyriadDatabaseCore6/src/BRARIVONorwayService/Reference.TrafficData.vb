' Maps traffic measurement records and a vehicle description onto plain classes whose attributes
' let XmlSerializer read and write them in the roadTrafficData and common XML namespaces.
' TrafficData is the abstract root. Its XmlInclude list names the six concrete kinds the
' serializer may find wherever a TrafficData is expected: speed, headway, gap, flow, concentration
' and individual vehicle values. Each kind writes its own ordered child elements after the two
' base elements. Every property setter stores the value and then raises a change notification
' carrying the property's name, so the objects also work as bindable models.
' IndividualVehicleDataValues pairs each value-typed member with a Specified flag that decides
' whether its element is written, and it reaches Vehicle, which in turn holds the
' _VehicleStatusEnum wrapper.
Namespace BRARIVONorwayService
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TrafficSpeed)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TrafficHeadway)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TrafficGap)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TrafficFlow)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TrafficConcentration)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(IndividualVehicleDataValues)),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/roadTrafficData")>  _
    Partial Public MustInherit Class TrafficData
        Inherits BasicData
        
        ''' <summary>
        ''' This field is shared by all six derived kinds. XmlSerializer writes base-class members
        ''' before derived ones, so when set, this element (Order 0 here) comes ahead of every
        ''' element the subtype declares, even though the subtype's own Order numbers also restart
        ''' at 0. A Nothing reference is left out of the XML entirely.
        ''' </summary>
        Private forVehiclesWithCharacteristicsOfField As VehicleCharacteristics
        
        ''' <summary>
        ''' This is the base type's extension slot. Order 1 places it after
        ''' forVehiclesWithCharacteristicsOf but still before any element declared in a derived
        ''' class.
        ''' </summary>
        Private _trafficDataExtensionField As _ExtensionType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property forVehiclesWithCharacteristicsOf() As VehicleCharacteristics
            Get
                ' The getter returns the stored reference itself. Changes made through it to the
                ' VehicleCharacteristics object bypass this setter and raise no notification for
                ' forVehiclesWithCharacteristicsOf.
                Return Me.forVehiclesWithCharacteristicsOfField
            End Get
            Set
                ' No comparison with the old value is made, so assigning the same reference again
                ' still sends a notification.
                Me.forVehiclesWithCharacteristicsOfField = value
                ' RaisePropertyChanged is not declared in this class and resolves to the member
                ' inherited through BasicData. The string must stay equal to the property name,
                ' because a rename that misses the string would announce a name that no longer
                ' exists.
                Me.RaisePropertyChanged("forVehiclesWithCharacteristicsOf")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property _trafficDataExtension() As _ExtensionType
            Get
                Return Me._trafficDataExtensionField
            End Get
            Set
                Me._trafficDataExtensionField = value
                ' The notification is raised after the field is written, so a handler that reads
                ' _trafficDataExtension sees the new value.
                Me.RaisePropertyChanged("_trafficDataExtension")
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/roadTrafficData")>  _
    Public Class TrafficSpeed
        Inherits TrafficData
        
        ''' <summary>
        ''' This is Order 0 of TrafficSpeed. With every member set, the written sequence is:
        ''' forVehiclesWithCharacteristicsOf, _trafficDataExtension, averageVehicleSpeed, the
        ''' speedPercentile items, normallyExpectedSpeed, minimumSpeed, maximumSpeed, then
        ''' _trafficSpeedExtension.
        ''' </summary>
        Private averageVehicleSpeedField As SpeedValue
        
        ''' <summary>
        ''' This array of percentile entries is mapped by the XmlElement attribute on its property.
        ''' Each entry becomes a repeated speedPercentile element placed directly inside
        ''' TrafficSpeed, with no wrapping container element.
        ''' </summary>
        Private speedPercentileField() As SpeedPercentile
        
        ''' <summary>
        ''' The three SpeedValue fields from here down are independent references. Nothing in this
        ''' class checks that minimumSpeed is at most maximumSpeed, or that averageVehicleSpeed lies
        ''' between them; any such rule must be applied by the code that fills them.
        ''' </summary>
        Private normallyExpectedSpeedField As SpeedValue
        
        Private minimumSpeedField As SpeedValue
        
        Private maximumSpeedField As SpeedValue
        
        ''' <summary>
        ''' This is the extension slot for the speed kind. At Order 5 it is the last child element
        ''' TrafficSpeed writes.
        ''' </summary>
        Private _trafficSpeedExtensionField As _ExtensionType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property averageVehicleSpeed() As SpeedValue
            Get
                Return Me.averageVehicleSpeedField
            End Get
            Set
                Me.averageVehicleSpeedField = value
                Me.RaisePropertyChanged("averageVehicleSpeed")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("speedPercentile", IsNullable:=true, Order:=1)>  _
        Public Property speedPercentile() As SpeedPercentile()
            Get
                ' The getter hands out the live array. Replacing an entry, as in
                ' speedPercentile(0) = x, changes the stored data without any notification; only
                ' assigning a whole new array goes through the setter.
                Return Me.speedPercentileField
            End Get
            Set
                ' IsNullable:=true on this property means an array entry that is Nothing is
                ' written as a speedPercentile element marked xsi:nil rather than being dropped. A
                ' Nothing array writes no speedPercentile elements at all.
                Me.speedPercentileField = value
                Me.RaisePropertyChanged("speedPercentile")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property normallyExpectedSpeed() As SpeedValue
            Get
                Return Me.normallyExpectedSpeedField
            End Get
            Set
                Me.normallyExpectedSpeedField = value
                ' Each setter passes its own literal name. Copying a property block to add a new
                ' member without changing this string would make listeners see the wrong property
                ' change.
                Me.RaisePropertyChanged("normallyExpectedSpeed")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property minimumSpeed() As SpeedValue
            Get
                Return Me.minimumSpeedField
            End Get
            Set
                Me.minimumSpeedField = value
                Me.RaisePropertyChanged("minimumSpeed")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property maximumSpeed() As SpeedValue
            Get
                Return Me.maximumSpeedField
            End Get
            Set
                Me.maximumSpeedField = value
                Me.RaisePropertyChanged("maximumSpeed")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=5)>  _
        Public Property _trafficSpeedExtension() As _ExtensionType
            Get
                Return Me._trafficSpeedExtensionField
            End Get
            Set
                Me._trafficSpeedExtensionField = value
                Me.RaisePropertyChanged("_trafficSpeedExtension")
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/roadTrafficData")>  _
    Public Class SpeedPercentile
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' This class pairs a vehicle percentage with the speed at that percentile. It derives from
        ''' Object rather than TrafficData, so it carries none of the base elements and declares its
        ''' own PropertyChanged event and raiser.
        ''' </summary>
        Private vehiclePercentageField As PercentageValue
        
        ''' <summary>
        ''' This single SpeedValue shares its name with the TrafficSpeed.speedPercentile array.
        ''' Inside each speedPercentile item it serializes as a child element also called
        ''' speedPercentile, so the XML nests a speedPercentile element within a speedPercentile
        ''' element.
        ''' </summary>
        Private speedPercentileField As SpeedValue
        
        Private _speedPercentileExtensionField As _ExtensionType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property vehiclePercentage() As PercentageValue
            Get
                Return Me.vehiclePercentageField
            End Get
            Set
                Me.vehiclePercentageField = value
                ' This call reaches the Protected RaisePropertyChanged at the end of this class,
                ' which a subclass could also call.
                Me.RaisePropertyChanged("vehiclePercentage")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property speedPercentile() As SpeedValue
            Get
                Return Me.speedPercentileField
            End Get
            Set
                Me.speedPercentileField = value
                Me.RaisePropertyChanged("speedPercentile")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property _speedPercentileExtension() As _ExtensionType
            Get
                Return Me._speedPercentileExtensionField
            End Get
            Set
                Me._speedPercentileExtensionField = value
                Me.RaisePropertyChanged("_speedPercentileExtension")
            End Set
        End Property
        
        ''' <summary>
        ''' This is the interface's change event. When nothing is subscribed, RaiseEvent does
        ''' nothing, so the setters cost only the assignment when the object is used purely for
        ''' serialization.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' A new PropertyChangedEventArgs is built on every call, carrying the name exactly as
            ' passed. Handlers run synchronously on the thread that made the assignment, before
            ' the setter returns.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/roadTrafficData")>  _
    Public Class TrafficHeadway
        Inherits TrafficData
        
        ''' <summary>
        ''' TrafficHeadway and TrafficGap have the same shape, a FloatingPointMetreDistanceValue
        ''' distance and a DurationValue time, and differ only in type and element names. On
        ''' reading, the xsi:type on the incoming element is what decides which of the two is built.
        ''' </summary>
        Private averageDistanceHeadwayField As FloatingPointMetreDistanceValue
        
        ''' <summary>
        ''' This is the time counterpart of averageDistanceHeadway. Both are optional references,
        ''' and either may be set without the other.
        ''' </summary>
        Private averageTimeHeadwayField As DurationValue
        
        Private _trafficHeadwayExtensionField As _ExtensionType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property averageDistanceHeadway() As FloatingPointMetreDistanceValue
            Get
                Return Me.averageDistanceHeadwayField
            End Get
            Set
                Me.averageDistanceHeadwayField = value
                Me.RaisePropertyChanged("averageDistanceHeadway")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property averageTimeHeadway() As DurationValue
            Get
                Return Me.averageTimeHeadwayField
            End Get
            Set
                Me.averageTimeHeadwayField = value
                Me.RaisePropertyChanged("averageTimeHeadway")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property _trafficHeadwayExtension() As _ExtensionType
            Get
                ' The extension getter returns the stored reference unchanged. A Nothing value
                ' means no _trafficHeadwayExtension element is written.
                Return Me._trafficHeadwayExtensionField
            End Get
            Set
                Me._trafficHeadwayExtensionField = value
                Me.RaisePropertyChanged("_trafficHeadwayExtension")
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/roadTrafficData")>  _
    Public Class TrafficGap
        Inherits TrafficData
        
        ''' <summary>
        ''' Element names in this class come from the property names themselves, because the
        ''' XmlElement attributes give only an Order. Renaming averageDistanceGap would therefore
        ''' rename the XML element as well.
        ''' </summary>
        Private averageDistanceGapField As FloatingPointMetreDistanceValue
        
        ''' <summary>
        ''' This is Order 1, after the distance gap. Like the distance, it is a reference type, so
        ''' Nothing means the element is absent.
        ''' </summary>
        Private averageTimeGapField As DurationValue
        
        Private _trafficGapExtensionField As _ExtensionType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property averageDistanceGap() As FloatingPointMetreDistanceValue
            Get
                Return Me.averageDistanceGapField
            End Get
            Set
                Me.averageDistanceGapField = value
                Me.RaisePropertyChanged("averageDistanceGap")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property averageTimeGap() As DurationValue
            Get
                Return Me.averageTimeGapField
            End Get
            Set
                Me.averageTimeGapField = value
                Me.RaisePropertyChanged("averageTimeGap")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property _trafficGapExtension() As _ExtensionType
            Get
                Return Me._trafficGapExtensionField
            End Get
            Set
                Me._trafficGapExtensionField = value
                Me.RaisePropertyChanged("_trafficGapExtension")
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/roadTrafficData")>  _
    Public Class TrafficFlow
        Inherits TrafficData
        
        ''' <summary>
        ''' TrafficFlow declares nine ordered elements, Order 0 to 8, all written after the two
        ''' TrafficData elements. Changing any Order value reorders the XML this class produces.
        ''' </summary>
        Private axleFlowField As AxleFlowValue
        
        ''' <summary>
        ''' pcuFlow has its own PcuFlowValue type and is stored independently of axleFlow and
        ''' vehicleFlow; no value here is derived from another.
        ''' </summary>
        Private pcuFlowField As PcuFlowValue
        
        ''' <summary>
        ''' This field reuses PercentageValue, the same type as TrafficConcentration.occupancy and
        ''' SpeedPercentile.vehiclePercentage.
        ''' </summary>
        Private percentageLongVehiclesField As PercentageValue
        
        Private vehicleFlowField As VehicleFlowValue
        
        ''' <summary>
        ''' normallyExpectedFlow shares the VehicleFlowValue type with vehicleFlow. Both are kept
        ''' exactly as assigned, and nothing in this class relates one to the other.
        ''' </summary>
        Private normallyExpectedFlowField As VehicleFlowValue
        
        ''' <summary>
        ''' The annual and monthly daily-traffic figures share DailyTrafficFlowValue. Each is stored
        ''' as supplied, with no derivation of one from the other.
        ''' </summary>
        Private annualAverageDailyTrafficField As DailyTrafficFlowValue
        
        Private monthlyAverageDailyTrafficField As DailyTrafficFlowValue
        
        ''' <summary>
        ''' At Order 7, axleCharacteristics is written after all the flow values and just before the
        ''' extension slot.
        ''' </summary>
        Private axleCharacteristicsField As AxleCharacteristics
        
        Private _trafficFlowExtensionField As _ExtensionType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property axleFlow() As AxleFlowValue
            Get
                Return Me.axleFlowField
            End Get
            Set
                Me.axleFlowField = value
                Me.RaisePropertyChanged("axleFlow")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property pcuFlow() As PcuFlowValue
            Get
                Return Me.pcuFlowField
            End Get
            Set
                Me.pcuFlowField = value
                Me.RaisePropertyChanged("pcuFlow")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property percentageLongVehicles() As PercentageValue
            Get
                Return Me.percentageLongVehiclesField
            End Get
            Set
                Me.percentageLongVehiclesField = value
                Me.RaisePropertyChanged("percentageLongVehicles")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property vehicleFlow() As VehicleFlowValue
            Get
                Return Me.vehicleFlowField
            End Get
            Set
                Me.vehicleFlowField = value
                ' As with every setter here, the new reference is stored even when it is Nothing,
                ' and the notification still fires; clearing a value is announced the same way as
                ' setting one.
                Me.RaisePropertyChanged("vehicleFlow")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property normallyExpectedFlow() As VehicleFlowValue
            Get
                Return Me.normallyExpectedFlowField
            End Get
            Set
                Me.normallyExpectedFlowField = value
                Me.RaisePropertyChanged("normallyExpectedFlow")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=5)>  _
        Public Property annualAverageDailyTraffic() As DailyTrafficFlowValue
            Get
                Return Me.annualAverageDailyTrafficField
            End Get
            Set
                Me.annualAverageDailyTrafficField = value
                Me.RaisePropertyChanged("annualAverageDailyTraffic")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=6)>  _
        Public Property monthlyAverageDailyTraffic() As DailyTrafficFlowValue
            Get
                Return Me.monthlyAverageDailyTrafficField
            End Get
            Set
                Me.monthlyAverageDailyTrafficField = value
                Me.RaisePropertyChanged("monthlyAverageDailyTraffic")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=7)>  _
        Public Property axleCharacteristics() As AxleCharacteristics
            Get
                Return Me.axleCharacteristicsField
            End Get
            Set
                Me.axleCharacteristicsField = value
                Me.RaisePropertyChanged("axleCharacteristics")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=8)>  _
        Public Property _trafficFlowExtension() As _ExtensionType
            Get
                Return Me._trafficFlowExtensionField
            End Get
            Set
                Me._trafficFlowExtensionField = value
                Me.RaisePropertyChanged("_trafficFlowExtension")
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/roadTrafficData")>  _
    Public Class TrafficConcentration
        Inherits TrafficData
        
        ''' <summary>
        ''' density has its own TrafficDensityValue type. It is independent of occupancy, and either
        ''' element may be present alone.
        ''' </summary>
        Private densityField As TrafficDensityValue
        
        ''' <summary>
        ''' occupancy is a PercentageValue, so it follows the same mapping as the other percentage
        ''' members in these classes.
        ''' </summary>
        Private occupancyField As PercentageValue
        
        Private _trafficConcentrationExtensionField As _ExtensionType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property density() As TrafficDensityValue
            Get
                Return Me.densityField
            End Get
            Set
                Me.densityField = value
                Me.RaisePropertyChanged("density")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property occupancy() As PercentageValue
            Get
                Return Me.occupancyField
            End Get
            Set
                Me.occupancyField = value
                Me.RaisePropertyChanged("occupancy")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property _trafficConcentrationExtension() As _ExtensionType
            Get
                Return Me._trafficConcentrationExtensionField
            End Get
            Set
                Me._trafficConcentrationExtensionField = value
                Me.RaisePropertyChanged("_trafficConcentrationExtension")
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/roadTrafficData")>  _
    Public Class IndividualVehicleDataValues
        Inherits TrafficData
        
        ''' <summary>
        ''' Date is a value type, so if no arrivalTime element is read, this field keeps
        ''' Date.MinValue. arrivalTimeFieldSpecified is what records whether a real time was
        ''' present.
        ''' </summary>
        Private arrivalTimeField As Date
        
        ''' <summary>
        ''' This is the backing flag for arrivalTimeSpecified. XmlSerializer pairs a Boolean member
        ''' named with the Specified suffix with the member of the same base name. It writes
        ''' arrivalTime only when the flag is True, and sets the flag to True when it reads that
        ''' element.
        ''' </summary>
        Private arrivalTimeFieldSpecified As Boolean
        
        ''' <summary>
        ''' Single fields default to 0, which is also a possible measured value. The matching
        ''' Specified flag is the only way to tell "not present" from a real 0.
        ''' </summary>
        Private distanceGapField As Single
        
        Private distanceGapFieldSpecified As Boolean
        
        Private distanceHeadwayField As Single
        
        Private distanceHeadwayFieldSpecified As Boolean
        
        Private exitTimeField As Date
        
        Private exitTimeFieldSpecified As Boolean
        
        ''' <summary>
        ''' passageDuration and presenceDuration are bare Single numbers here. They are not the
        ''' DurationValue objects that TrafficHeadway and TrafficGap use.
        ''' </summary>
        Private passageDurationField As Single
        
        Private passageDurationFieldSpecified As Boolean
        
        Private presenceDurationField As Single
        
        Private presenceDurationFieldSpecified As Boolean
        
        ''' <summary>
        ''' For example, speed = 0 with speedSpecified = False writes no speed element at all, while
        ''' speed = 0 with speedSpecified = True writes a speed element containing 0.
        ''' </summary>
        Private speedField As Single
        
        Private speedFieldSpecified As Boolean
        
        Private timeGapField As Single
        
        Private timeGapFieldSpecified As Boolean
        
        Private timeHeadwayField As Single
        
        Private timeHeadwayFieldSpecified As Boolean
        
        ''' <summary>
        ''' individualVehicle is a reference type and needs no Specified flag: Nothing already means
        ''' absent, and the element is then omitted.
        ''' </summary>
        Private individualVehicleField As Vehicle
        
        Private _individualVehicleDataValuesExtensionField As _ExtensionType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property arrivalTime() As Date
            Get
                Return Me.arrivalTimeField
            End Get
            Set
                ' Assigning arrivalTime leaves arrivalTimeSpecified untouched. Setting the time
                ' without also setting the flag to True keeps the element out of the XML.
                Me.arrivalTimeField = value
                Me.RaisePropertyChanged("arrivalTime")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property arrivalTimeSpecified() As Boolean
            Get
                ' XmlIgnore on this property stops XmlSerializer from writing the flag as an
                ' element of its own. The serializer still consults it to decide whether
                ' arrivalTime is emitted.
                Return Me.arrivalTimeFieldSpecified
            End Get
            Set
                Me.arrivalTimeFieldSpecified = value
                ' The flag raises its own notification, separate from arrivalTime's, so a listener
                ' tracking presence must watch arrivalTimeSpecified as well.
                Me.RaisePropertyChanged("arrivalTimeSpecified")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property distanceGap() As Single
            Get
                Return Me.distanceGapField
            End Get
            Set
                Me.distanceGapField = value
                Me.RaisePropertyChanged("distanceGap")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property distanceGapSpecified() As Boolean
            Get
                Return Me.distanceGapFieldSpecified
            End Get
            Set
                Me.distanceGapFieldSpecified = value
                Me.RaisePropertyChanged("distanceGapSpecified")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property distanceHeadway() As Single
            Get
                Return Me.distanceHeadwayField
            End Get
            Set
                Me.distanceHeadwayField = value
                Me.RaisePropertyChanged("distanceHeadway")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property distanceHeadwaySpecified() As Boolean
            Get
                Return Me.distanceHeadwayFieldSpecified
            End Get
            Set
                Me.distanceHeadwayFieldSpecified = value
                Me.RaisePropertyChanged("distanceHeadwaySpecified")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property exitTime() As Date
            Get
                ' exitTime and arrivalTime are stored independently. Nothing here derives one from
                ' the other or checks that exit follows arrival.
                Return Me.exitTimeField
            End Get
            Set
                Me.exitTimeField = value
                Me.RaisePropertyChanged("exitTime")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property exitTimeSpecified() As Boolean
            Get
                Return Me.exitTimeFieldSpecified
            End Get
            Set
                Me.exitTimeFieldSpecified = value
                Me.RaisePropertyChanged("exitTimeSpecified")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property passageDuration() As Single
            Get
                Return Me.passageDurationField
            End Get
            Set
                Me.passageDurationField = value
                Me.RaisePropertyChanged("passageDuration")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property passageDurationSpecified() As Boolean
            Get
                Return Me.passageDurationFieldSpecified
            End Get
            Set
                Me.passageDurationFieldSpecified = value
                Me.RaisePropertyChanged("passageDurationSpecified")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=5)>  _
        Public Property presenceDuration() As Single
            Get
                Return Me.presenceDurationField
            End Get
            Set
                Me.presenceDurationField = value
                Me.RaisePropertyChanged("presenceDuration")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property presenceDurationSpecified() As Boolean
            Get
                Return Me.presenceDurationFieldSpecified
            End Get
            Set
                Me.presenceDurationFieldSpecified = value
                Me.RaisePropertyChanged("presenceDurationSpecified")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=6)>  _
        Public Property speed() As Single
            Get
                Return Me.speedField
            End Get
            Set
                ' Assigning speed never touches speedSpecified. A caller that sets speed = 87.5
                ' but leaves the flag False still sends no speed element.
                Me.speedField = value
                Me.RaisePropertyChanged("speed")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property speedSpecified() As Boolean
            Get
                Return Me.speedFieldSpecified
            End Get
            Set
                Me.speedFieldSpecified = value
                Me.RaisePropertyChanged("speedSpecified")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=7)>  _
        Public Property timeGap() As Single
            Get
                ' timeGap and timeHeadway are Single values with Specified flags. They are not the
                ' DurationValue references used by TrafficGap.averageTimeGap and
                ' TrafficHeadway.averageTimeHeadway, so values moved between them need conversion
                ' by the caller.
                Return Me.timeGapField
            End Get
            Set
                Me.timeGapField = value
                Me.RaisePropertyChanged("timeGap")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property timeGapSpecified() As Boolean
            Get
                Return Me.timeGapFieldSpecified
            End Get
            Set
                Me.timeGapFieldSpecified = value
                Me.RaisePropertyChanged("timeGapSpecified")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=8)>  _
        Public Property timeHeadway() As Single
            Get
                Return Me.timeHeadwayField
            End Get
            Set
                Me.timeHeadwayField = value
                Me.RaisePropertyChanged("timeHeadway")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property timeHeadwaySpecified() As Boolean
            Get
                Return Me.timeHeadwayFieldSpecified
            End Get
            Set
                Me.timeHeadwayFieldSpecified = value
                Me.RaisePropertyChanged("timeHeadwaySpecified")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=9)>  _
        Public Property individualVehicle() As Vehicle
            Get
                ' Vehicle is mapped to the common namespace. Its child elements are therefore
                ' qualified with that namespace, while the elements of this record sit in
                ' roadTrafficData.
                Return Me.individualVehicleField
            End Get
            Set
                Me.individualVehicleField = value
                Me.RaisePropertyChanged("individualVehicle")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=10)>  _
        Public Property _individualVehicleDataValuesExtension() As _ExtensionType
            Get
                Return Me._individualVehicleDataValuesExtensionField
            End Get
            Set
                Me._individualVehicleDataValuesExtensionField = value
                ' The extension element is Order 10, the last element this record writes, after
                ' individualVehicle.
                Me.RaisePropertyChanged("_individualVehicleDataValuesExtension")
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>  _
    Public Class Vehicle
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' The identifying fields in this class are plain Strings with no format checks. Nothing
        ''' leaves an element out, while an empty string still writes an empty element.
        ''' </summary>
        Private anonymizedVehicleReferenceField As String
        
        ''' <summary>
        ''' vehicleColour is a MultilingualString rather than a String, so it follows that type's
        ''' own mapping instead of being written as plain text here.
        ''' </summary>
        Private vehicleColourField As MultilingualString
        
        Private vehicleCountryOfOriginField As String
        
        Private vehicleIdentifierField As String
        
        Private vehicleManufacturerField As String
        
        Private vehicleModelField As String
        
        Private vehicleRegistrationPlateIdentifierField As String
        
        ''' <summary>
        ''' vehicleStatus holds a _VehicleStatusEnum wrapper object rather than the enum itself.
        ''' This lets the XML carry an _extendedValue attribute alongside the status text.
        ''' </summary>
        Private vehicleStatusField As _VehicleStatusEnum
        
        ''' <summary>
        ''' This field uses the same VehicleCharacteristics type as
        ''' TrafficData.forVehiclesWithCharacteristicsOf, but the two are separate fields and
        ''' nothing copies one into the other.
        ''' </summary>
        Private vehicleCharacteristicsField As VehicleCharacteristics
        
        ''' <summary>
        ''' axleSpacingOnVehicle and specificAxleWeight use the same repeated, nil-allowed element
        ''' mapping as TrafficSpeed.speedPercentile. Their lengths are independent, and nothing ties
        ''' entry i of one to entry i of the other.
        ''' </summary>
        Private axleSpacingOnVehicleField() As AxleSpacing
        
        Private specificAxleWeightField() As AxleWeight
        
        Private hazardousGoodsAssociatedWithVehicleField As HazardousMaterials
        
        Private _vehicleExtensionField As _ExtensionType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property anonymizedVehicleReference() As String
            Get
                Return Me.anonymizedVehicleReferenceField
            End Get
            Set
                Me.anonymizedVehicleReferenceField = value
                Me.RaisePropertyChanged("anonymizedVehicleReference")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property vehicleColour() As MultilingualString
            Get
                Return Me.vehicleColourField
            End Get
            Set
                Me.vehicleColourField = value
                Me.RaisePropertyChanged("vehicleColour")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property vehicleCountryOfOrigin() As String
            Get
                Return Me.vehicleCountryOfOriginField
            End Get
            Set
                Me.vehicleCountryOfOriginField = value
                Me.RaisePropertyChanged("vehicleCountryOfOrigin")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property vehicleIdentifier() As String
            Get
                Return Me.vehicleIdentifierField
            End Get
            Set
                Me.vehicleIdentifierField = value
                Me.RaisePropertyChanged("vehicleIdentifier")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property vehicleManufacturer() As String
            Get
                Return Me.vehicleManufacturerField
            End Get
            Set
                Me.vehicleManufacturerField = value
                Me.RaisePropertyChanged("vehicleManufacturer")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=5)>  _
        Public Property vehicleModel() As String
            Get
                Return Me.vehicleModelField
            End Get
            Set
                Me.vehicleModelField = value
                Me.RaisePropertyChanged("vehicleModel")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=6)>  _
        Public Property vehicleRegistrationPlateIdentifier() As String
            Get
                Return Me.vehicleRegistrationPlateIdentifierField
            End Get
            Set
                Me.vehicleRegistrationPlateIdentifierField = value
                Me.RaisePropertyChanged("vehicleRegistrationPlateIdentifier")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=7)>  _
        Public Property vehicleStatus() As _VehicleStatusEnum
            Get
                Return Me.vehicleStatusField
            End Get
            Set
                Me.vehicleStatusField = value
                Me.RaisePropertyChanged("vehicleStatus")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=8)>  _
        Public Property vehicleCharacteristics() As VehicleCharacteristics
            Get
                Return Me.vehicleCharacteristicsField
            End Get
            Set
                Me.vehicleCharacteristicsField = value
                Me.RaisePropertyChanged("vehicleCharacteristics")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("axleSpacingOnVehicle", IsNullable:=true, Order:=9)>  _
        Public Property axleSpacingOnVehicle() As AxleSpacing()
            Get
                ' The getter returns the live array, so editing an element in place raises no
                ' notification; only assigning a new array does.
                Return Me.axleSpacingOnVehicleField
            End Get
            Set
                Me.axleSpacingOnVehicleField = value
                Me.RaisePropertyChanged("axleSpacingOnVehicle")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("specificAxleWeight", IsNullable:=true, Order:=10)>  _
        Public Property specificAxleWeight() As AxleWeight()
            Get
                Return Me.specificAxleWeightField
            End Get
            Set
                Me.specificAxleWeightField = value
                Me.RaisePropertyChanged("specificAxleWeight")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=11)>  _
        Public Property hazardousGoodsAssociatedWithVehicle() As HazardousMaterials
            Get
                Return Me.hazardousGoodsAssociatedWithVehicleField
            End Get
            Set
                Me.hazardousGoodsAssociatedWithVehicleField = value
                Me.RaisePropertyChanged("hazardousGoodsAssociatedWithVehicle")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=12)>  _
        Public Property _vehicleExtension() As _ExtensionType
            Get
                Return Me._vehicleExtensionField
            End Get
            Set
                Me._vehicleExtensionField = value
                Me.RaisePropertyChanged("_vehicleExtension")
            End Set
        End Property
        
        ''' <summary>
        ''' Vehicle keeps its own event, separate from IndividualVehicleDataValues. A listener on
        ''' the record is told when its individualVehicle reference is replaced, but not when a
        ''' property of the nested Vehicle changes.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' This raiser has the same shape as the one in SpeedPercentile. The name passed by
            ' each setter reaches handlers unchanged.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>  _
    Public Class _VehicleStatusEnum
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' _extendedValue is mapped to an XML attribute, not an element. A Nothing string leaves
        ''' the attribute off.
        ''' </summary>
        Private _extendedValueField As String
        
        ''' <summary>
        ''' valueField is an enum, so it always holds some value, the enum's zero value if never
        ''' set. XmlText writes it as the text content of the vehicleStatus element, which means the
        ''' text has no absent state.
        ''' </summary>
        Private valueField As VehicleStatusEnum
        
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
        Public Property Value() As VehicleStatusEnum
            Get
                Return Me.valueField
            End Get
            Set(ByVal statusValue As VehicleStatusEnum)
                ' The setter's parameter is named statusValue instead of the implicit value. The
                ' behaviour is the same: store first, then notify.
                Me.valueField = statusValue
                ' The notification name is Value, matching the property rather than the field or
                ' the parameter.
                Me.RaisePropertyChanged("Value")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' This class owns its event independently of Vehicle, so a status change raised here
            ' does not surface as a vehicleStatus change on the owning Vehicle.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
End Namespace
