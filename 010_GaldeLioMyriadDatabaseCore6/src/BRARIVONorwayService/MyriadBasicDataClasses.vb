' Maps a road traffic and weather data model onto XML through XmlSerializer, across two schema
' namespaces: one for road traffic data and one for shared common types. Concrete records such as
' WindInformation descend from the abstract BasicData through WeatherData and carry a
' MeasurementOrCalculationTime. They also nest value objects such as Wind, whose readings derive
' from the abstract DataValue. Each root class implements INotifyPropertyChanged, and every setter
' stores its field and then raises the event, with subclasses calling the protected raiser they
' inherit. Optional value-type members pair with a Specified flag that the serializer consults,
' and XmlInclude lists let it resolve a derived type wherever a base type is declared.
Option Strict On
Option Explicit On

Imports System.Xml.Serialization
Imports System.ComponentModel
Imports GaldeLio.MyriadDatabaseCore6.BRARIVONorwayService


Namespace BRARIVONorwayService

    ''' <summary>
    ''' Abstract root of every measurement record. The XmlInclude list names the derived types the
    ''' serializer may meet where a member is typed as BasicData, and a subclass missing from it
    ''' makes XmlSerializer throw InvalidOperationException saying the type was not expected. A new
    ''' subclass belongs here, and also on any intermediate base such as WeatherData that is used as
    ''' a declared member type. DebuggerStepThrough makes the debugger step over these accessors
    ''' instead of into them.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>
    <System.SerializableAttribute()>
    <System.Diagnostics.DebuggerStepThroughAttribute()>
    <System.ComponentModel.DesignerCategoryAttribute("code")>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/roadTrafficData")>
    <XmlInclude(GetType(WeatherData))>
    <XmlInclude(GetType(WindInformation))>
    <XmlInclude(GetType(VisibilityInformation))>
    <XmlInclude(GetType(TemperatureInformation))>
    <XmlInclude(GetType(RoadSurfaceConditionInformation))>
    <XmlInclude(GetType(PressureInformation))>
    <XmlInclude(GetType(PrecipitationInformation))>
    <XmlInclude(GetType(PollutionInformation))>
    <XmlInclude(GetType(HumidityInformation))>
    <XmlInclude(GetType(TravelTimeData))>
    <XmlInclude(GetType(TrafficStatus))>
    <XmlInclude(GetType(TrafficData))>
    <XmlInclude(GetType(TrafficSpeed))>
    <XmlInclude(GetType(TrafficHeadway))>
    <XmlInclude(GetType(TrafficGap))>
    <XmlInclude(GetType(TrafficFlow))>
    <XmlInclude(GetType(TrafficConcentration))>
    <XmlInclude(GetType(IndividualVehicleDataValues))>
    Public MustInherit Class BasicData
        Inherits Object
        Implements INotifyPropertyChanged

        ''' <summary>
        ''' Read and written only through the property below, so each change passes through the
        ''' PropertyChanged notification. Nothing means no time is recorded, and the serializer then
        ''' writes no element for it.
        ''' </summary>
        Private measurementOrCalculationTimeField As MeasurementOrCalculationTime

        ''' <summary>
        ''' Extension payload that this class only stores and serializes, without inspecting it.
        ''' </summary>
        Private _basicDataExtensionField As _ExtensionType

        ''' <summary>
        ''' Once any element member of a class has an Order, XmlSerializer requires every element
        ''' member of that class to have one, so a new element property here needs a distinct number
        ''' such as 2 or serialization throws. Base-class elements are written before derived-class
        ''' elements, so each subclass numbers its own elements from 0.
        ''' </summary>
        <XmlElement(Order:=0)>
        Public Property measurementOrCalculationTime() As MeasurementOrCalculationTime
            Get
                Return Me.measurementOrCalculationTimeField
            End Get
            Set(ByVal value As MeasurementOrCalculationTime)
                Me.measurementOrCalculationTimeField = value
                ' Raised on every assignment, even when the new value equals the old one, so
                ' listeners must tolerate repeated notifications. The name is a string literal and
                ' must be changed along with the property.
                Me.RaisePropertyChanged("measurementOrCalculationTime")
            End Set
        End Property

        <XmlElement(Order:=1)>
        Public Property _basicDataExtension() As _ExtensionType
            Get
                Return Me._basicDataExtensionField
            End Get
            Set(ByVal value As _ExtensionType)
                Me._basicDataExtensionField = value
                Me.RaisePropertyChanged("_basicDataExtension")
            End Set
        End Property

        ''' <summary>
        ''' Declared once on this root; WeatherData, WindInformation and the other subclasses
        ''' declare no event of their own and report through RaisePropertyChanged.
        ''' </summary>
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Protected so that setters in derived classes can signal through the event declared here;
        ''' with no handler attached, RaiseEvent does nothing.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    ''' <summary>
    ''' Time stamp of a reading that combines an enum-wrapped meaning, an optional instant, an
    ''' optional period and an optional precision. The four elements are written in Order 0 to 3,
    ''' and the precision becomes an attribute on the element itself.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>
    <System.SerializableAttribute()>
    <System.Diagnostics.DebuggerStepThroughAttribute()>
    <System.ComponentModel.DesignerCategoryAttribute("code")>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/roadTrafficData")>
    Public Class MeasurementOrCalculationTime
        Inherits Object
        Implements INotifyPropertyChanged

        Private timeMeaningField As _TimeMeaningEnum

        ''' <summary>
        ''' Date is a value type and cannot be Nothing, so an unset time reads as Date.MinValue;
        ''' whether it appears in XML depends only on timeValueFieldSpecified.
        ''' </summary>
        Private timeValueField As Date

        ''' <summary>
        ''' Companion flag for timeValue: XmlSerializer writes timeValue only while this is True and
        ''' sets it to True when it reads the element.
        ''' </summary>
        Private timeValueFieldSpecified As Boolean

        Private periodField As Period

        Private _measurementOrCalculationTimeExtensionField As _ExtensionType

        Private timePrecisionField As TimePrecisionEnum

        Private timePrecisionFieldSpecified As Boolean

        <XmlElement(Order:=0)>
        Public Property timeMeaning() As _TimeMeaningEnum
            Get
                Return Me.timeMeaningField
            End Get
            Set(ByVal value As _TimeMeaningEnum)
                Me.timeMeaningField = value
                Me.RaisePropertyChanged("timeMeaning")
            End Set
        End Property

        <XmlElement(Order:=1)>
        Public Property timeValue() As Date
            Get
                Return Me.timeValueField
            End Get
            Set(ByVal value As Date)
                ' Assigning a time does not touch timeValueSpecified. A caller who sets only
                ' timeValue, say to 08:15, gets XML with no timeValue element, so both properties
                ' must be set.
                Me.timeValueField = value
                Me.RaisePropertyChanged("timeValue")
            End Set
        End Property

        ''' <summary>
        ''' XmlIgnore keeps the flag itself out of the XML, while the serializer still finds it
        ''' through the name pattern member plus Specified; renaming either side breaks the pairing.
        ''' </summary>
        <XmlIgnore()>
        Public Property timeValueSpecified() As Boolean
            Get
                Return Me.timeValueFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.timeValueFieldSpecified = value
                Me.RaisePropertyChanged("timeValueSpecified")
            End Set
        End Property

        ''' <summary>
        ''' Reference type, so no Specified flag is needed: a Nothing period is simply left out on
        ''' write.
        ''' </summary>
        <XmlElement(Order:=2)>
        Public Property period() As Period
            Get
                Return Me.periodField
            End Get
            Set(ByVal value As Period)
                Me.periodField = value
                Me.RaisePropertyChanged("period")
            End Set
        End Property

        <XmlElement(Order:=3)>
        Public Property _measurementOrCalculationTimeExtension() As _ExtensionType
            Get
                Return Me._measurementOrCalculationTimeExtensionField
            End Get
            Set(ByVal value As _ExtensionType)
                Me._measurementOrCalculationTimeExtensionField = value
                Me.RaisePropertyChanged("_measurementOrCalculationTimeExtension")
            End Set
        End Property

        ''' <summary>
        ''' Written as an attribute of this element rather than as a child, so Order does not apply
        ''' to it.
        ''' </summary>
        <XmlAttribute()>
        Public Property timePrecision() As TimePrecisionEnum
            Get
                Return Me.timePrecisionField
            End Get
            Set(ByVal value As TimePrecisionEnum)
                Me.timePrecisionField = value
                Me.RaisePropertyChanged("timePrecision")
            End Set
        End Property

        ''' <summary>
        ''' Same pairing as timeValueSpecified: while this is False the timePrecision attribute is
        ''' omitted. When the attribute is absent on read, the field keeps its default value of
        ''' zero.
        ''' </summary>
        <XmlIgnore()>
        Public Property timePrecisionSpecified() As Boolean
            Get
                Return Me.timePrecisionFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.timePrecisionFieldSpecified = value
                Me.RaisePropertyChanged("timePrecisionSpecified")
            End Set
        End Property

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    ''' <summary>
    ''' Wraps a TimeMeaningEnum so that one element holds the enum name as its text and a free-form
    ''' _extendedValue as an attribute.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>
    <System.SerializableAttribute()>
    <System.Diagnostics.DebuggerStepThroughAttribute()>
    <System.ComponentModel.DesignerCategoryAttribute("code")>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/roadTrafficData")>
    Public Class _TimeMeaningEnum
        Inherits Object
        Implements INotifyPropertyChanged

        ''' <summary>
        ''' Nothing leaves the _extendedValue attribute out on write.
        ''' </summary>
        Private _extendedValueField As String

        Private valueField As TimeMeaningEnum

        <XmlAttribute()>
        Public Property _extendedValue() As String
            Get
                Return Me._extendedValueField
            End Get
            Set(ByVal value As String)
                Me._extendedValueField = value
                Me.RaisePropertyChanged("_extendedValue")
            End Set
        End Property

        ''' <summary>
        ''' XmlText makes the enum the element's character content. Text that matches no
        ''' TimeMeaningEnum member makes deserialization throw instead of falling back to a default.
        ''' </summary>
        <XmlText()>
        Public Property Value() As TimeMeaningEnum
            Get
                Return Me.valueField
            End Get
            Set(ByVal value As TimeMeaningEnum)
                Me.valueField = value
                Me.RaisePropertyChanged("Value")
            End Set
        End Property

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    ''' <summary>
    ''' Abstract layer between BasicData and the weather record types. Its own XmlInclude list lets
    ''' the serializer resolve those subclasses where a member is declared as WeatherData. It adds
    ''' only one element, written after BasicData's two.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>
    <System.SerializableAttribute()>
    <System.Diagnostics.DebuggerStepThroughAttribute()>
    <System.ComponentModel.DesignerCategoryAttribute("code")>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/roadTrafficData")>
    <XmlInclude(GetType(WindInformation))>
    <XmlInclude(GetType(VisibilityInformation))>
    <XmlInclude(GetType(TemperatureInformation))>
    <XmlInclude(GetType(RoadSurfaceConditionInformation))>
    <XmlInclude(GetType(PressureInformation))>
    <XmlInclude(GetType(PrecipitationInformation))>
    <XmlInclude(GetType(PollutionInformation))>
    <XmlInclude(GetType(HumidityInformation))>
    Public MustInherit Class WeatherData
        Inherits BasicData

        ''' <summary>
        ''' Order 0 counts within this class only; in XML this element follows
        ''' measurementOrCalculationTime and _basicDataExtension from BasicData.
        ''' </summary>
        Private _weatherDataExtensionField As _ExtensionType

        <XmlElement(Order:=0)>
        Public Property _weatherDataExtension() As _ExtensionType
            Get
                Return Me._weatherDataExtensionField
            End Get
            Set(ByVal value As _ExtensionType)
                Me._weatherDataExtensionField = value
                ' Calls BasicData's protected raiser, so listeners subscribed to BasicData's
                ' PropertyChanged see this name too.
                Me.RaisePropertyChanged("_weatherDataExtension")
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Concrete wind record. A serialized instance writes, in order, BasicData's time and
    ''' extension, WeatherData's extension, then wind and this class's extension. When the declared
    ''' type is a base class, the element also carries an xsi:type naming WindInformation.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>
    <System.SerializableAttribute()>
    <System.Diagnostics.DebuggerStepThroughAttribute()>
    <System.ComponentModel.DesignerCategoryAttribute("code")>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/roadTrafficData")>
    Public Class WindInformation
        Inherits WeatherData

        ''' <summary>
        ''' Nothing means no wind element. The Wind object is held by reference, so later edits to
        ''' its readings raise Wind's own event, not this record's.
        ''' </summary>
        Private windField As Wind

        Private _windInformationExtensionField As _ExtensionType

        <XmlElement(Order:=0)>
        Public Property wind() As Wind
            Get
                Return Me.windField
            End Get
            Set(ByVal value As Wind)
                Me.windField = value
                Me.RaisePropertyChanged("wind")
            End Set
        End Property

        <XmlElement(Order:=1)>
        Public Property _windInformationExtension() As _ExtensionType
            Get
                Return Me._windInformationExtensionField
            End Get
            Set(ByVal value As _ExtensionType)
                Me._windInformationExtensionField = value
                Me.RaisePropertyChanged("_windInformationExtension")
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Groups the wind readings of one measurement under the common namespace. Every reading is
    ''' optional, speed and direction each appear as a current and a maximum value, and direction
    ''' comes both as a bearing and as a compass value, each in its own element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>
    <System.SerializableAttribute()>
    <System.Diagnostics.DebuggerStepThroughAttribute()>
    <System.ComponentModel.DesignerCategoryAttribute("code")>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class Wind
        Inherits Object
        Implements INotifyPropertyChanged

        ''' <summary>
        ''' Typed nonNegativeInteger in the schema but held as a String, so this class stores
        ''' whatever text it is given without checking it.
        ''' </summary>
        Private windMeasurementHeightField As String

        Private windSpeedField As WindSpeedValue

        Private maximumWindSpeedField As WindSpeedValue

        Private windDirectionBearingField As DirectionBearingValue

        Private maximumWindDirectionBearingField As DirectionBearingValue

        Private windDirectionCompassField As DirectionCompassValue

        Private maximumWindDirectionCompassField As DirectionCompassValue

        Private _windExtensionField As _ExtensionType

        ''' <summary>
        ''' The eight element members carry distinct orders 0 through 7; inserting a new reading
        ''' means renumbering the ones that follow it.
        ''' </summary>
        <XmlElement(DataType:="nonNegativeInteger", Order:=0)>
        Public Property windMeasurementHeight() As String
            Get
                Return Me.windMeasurementHeightField
            End Get
            Set(ByVal value As String)
                Me.windMeasurementHeightField = value
                Me.RaisePropertyChanged("windMeasurementHeight")
            End Set
        End Property

        ''' <summary>
        ''' windSpeed and maximumWindSpeed share WindSpeedValue, so each carries its own DataValue
        ''' quality attributes such as accuracy.
        ''' </summary>
        <XmlElement(Order:=1)>
        Public Property windSpeed() As WindSpeedValue
            Get
                Return Me.windSpeedField
            End Get
            Set(ByVal value As WindSpeedValue)
                Me.windSpeedField = value
                Me.RaisePropertyChanged("windSpeed")
            End Set
        End Property

        <XmlElement(Order:=2)>
        Public Property maximumWindSpeed() As WindSpeedValue
            Get
                Return Me.maximumWindSpeedField
            End Get
            Set(ByVal value As WindSpeedValue)
                Me.maximumWindSpeedField = value
                Me.RaisePropertyChanged("maximumWindSpeed")
            End Set
        End Property

        ''' <summary>
        ''' Bearing and compass forms can both be filled at once, because the class enforces no
        ''' choice between them.
        ''' </summary>
        <XmlElement(Order:=3)>
        Public Property windDirectionBearing() As DirectionBearingValue
            Get
                Return Me.windDirectionBearingField
            End Get
            Set(ByVal value As DirectionBearingValue)
                Me.windDirectionBearingField = value
                Me.RaisePropertyChanged("windDirectionBearing")
            End Set
        End Property

        <XmlElement(Order:=4)>
        Public Property maximumWindDirectionBearing() As DirectionBearingValue
            Get
                Return Me.maximumWindDirectionBearingField
            End Get
            Set(ByVal value As DirectionBearingValue)
                Me.maximumWindDirectionBearingField = value
                Me.RaisePropertyChanged("maximumWindDirectionBearing")
            End Set
        End Property

        <XmlElement(Order:=5)>
        Public Property windDirectionCompass() As DirectionCompassValue
            Get
                Return Me.windDirectionCompassField
            End Get
            Set(ByVal value As DirectionCompassValue)
                Me.windDirectionCompassField = value
                Me.RaisePropertyChanged("windDirectionCompass")
            End Set
        End Property

        <XmlElement(Order:=6)>
        Public Property maximumWindDirectionCompass() As DirectionCompassValue
            Get
                Return Me.maximumWindDirectionCompassField
            End Get
            Set(ByVal value As DirectionCompassValue)
                Me.maximumWindDirectionCompassField = value
                Me.RaisePropertyChanged("maximumWindDirectionCompass")
            End Set
        End Property

        ''' <summary>
        ''' Last in Wind's element sequence, so any new reading placed before it needs this order
        ''' shifted up.
        ''' </summary>
        <XmlElement(Order:=7)>
        Public Property _windExtension() As _ExtensionType
            Get
                Return Me._windExtensionField
            End Get
            Set(ByVal value As _ExtensionType)
                Me._windExtensionField = value
                Me.RaisePropertyChanged("_windExtension")
            End Set
        End Property

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    ''' <summary>
    ''' One wind speed reading: DataValue supplies the error flag and quality attributes, and this
    ''' class supplies the number. With windSpeed 12.5, accuracy 0.5 and accuracySpecified True, the
    ''' element gets an accuracy attribute. Its children are dataError (only if dataErrorSpecified
    ''' is True), any reasonForDataError and extension, and then windSpeed 12.5.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>
    <System.SerializableAttribute()>
    <System.Diagnostics.DebuggerStepThroughAttribute()>
    <System.ComponentModel.DesignerCategoryAttribute("code")>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class WindSpeedValue
        Inherits DataValue

        ''' <summary>
        ''' Single has no Specified partner here, so windSpeed is always written, as 0 when never
        ''' set.
        ''' </summary>
        Private windSpeedField As Single

        Private _windSpeedValueExtensionField As _ExtensionType

        <XmlElement(Order:=0)>
        Public Property windSpeed() As Single
            Get
                Return Me.windSpeedField
            End Get
            Set(ByVal value As Single)
                Me.windSpeedField = value
                Me.RaisePropertyChanged("windSpeed")
            End Set
        End Property

        <XmlElement(Order:=1)>
        Public Property _windSpeedValueExtension() As _ExtensionType
            Get
                Return Me._windSpeedValueExtensionField
            End Get
            Set(ByVal value As _ExtensionType)
                Me._windSpeedValueExtensionField = value
                Me.RaisePropertyChanged("_windSpeedValueExtension")
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Abstract base for every measured or computed value. The three elements it declares precede
    ''' each subclass's own elements, and the rest of its members go out as attributes on the
    ''' value's element. The XmlInclude list must name each concrete value type used where DataValue
    ''' is the declared type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>
    <System.SerializableAttribute()>
    <System.Diagnostics.DebuggerStepThroughAttribute()>
    <System.ComponentModel.DesignerCategoryAttribute("code")>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    <XmlInclude(GetType(TrafficStatusValue))>
    <XmlInclude(GetType(TrafficDensityValue))>
    <XmlInclude(GetType(PcuFlowValue))>
    <XmlInclude(GetType(DurationValue))>
    <XmlInclude(GetType(DateTimeValue))>
    <XmlInclude(GetType(DailyTrafficFlowValue))>
    <XmlInclude(GetType(AxleFlowValue))>
    <XmlInclude(GetType(WindSpeedValue))>
    <XmlInclude(GetType(VehicleFlowValue))>
    <XmlInclude(GetType(TemperatureValue))>
    <XmlInclude(GetType(SpeedValue))>
    <XmlInclude(GetType(PressureValue))>
    <XmlInclude(GetType(PrecipitationIntensityValue))>
    <XmlInclude(GetType(PercentageValue))>
    <XmlInclude(GetType(MicrogramsConcentrationValue))>
    <XmlInclude(GetType(KilogramsConcentrationValue))>
    <XmlInclude(GetType(IntegerMetreDistanceValue))>
    <XmlInclude(GetType(FrictionValue))>
    <XmlInclude(GetType(FloatingPointMetreDistanceValue))>
    <XmlInclude(GetType(DirectionCompassValue))>
    <XmlInclude(GetType(DirectionBearingValue))>
    <XmlInclude(GetType(ApplicationRateValue))>
    Public MustInherit Class DataValue
        Inherits Object
        Implements INotifyPropertyChanged

        ''' <summary>
        ''' With dataErrorFieldSpecified False the element is omitted, which a reader can tell apart
        ''' from an explicit false.
        ''' </summary>
        Private dataErrorField As Boolean

        Private dataErrorFieldSpecified As Boolean

        Private reasonForDataErrorField As MultilingualString

        Private _dataValueExtensionField As _ExtensionType

        ''' <summary>
        ''' accuracy, smoothingFactor, standardDeviation and supplierCalculatedDataQuality are
        ''' Single attributes, each gated by its own Specified flag. Their fields start at 0, so a 0
        ''' with the flag False means absent, not zero.
        ''' </summary>
        Private accuracyField As Single

        Private accuracyFieldSpecified As Boolean

        Private computationalMethodField As ComputationMethodEnum

        Private computationalMethodFieldSpecified As Boolean

        ''' <summary>
        ''' The two input counts have no Specified flag because they are strings; Nothing omits the
        ''' attribute.
        ''' </summary>
        Private numberOfIncompleteInputsField As String

        Private numberOfInputValuesUsedField As String

        Private smoothingFactorField As Single

        Private smoothingFactorFieldSpecified As Boolean

        Private standardDeviationField As Single

        Private standardDeviationFieldSpecified As Boolean

        Private supplierCalculatedDataQualityField As Single

        Private supplierCalculatedDataQualityFieldSpecified As Boolean

        <XmlElement(Order:=0)>
        Public Property dataError() As Boolean
            Get
                Return Me.dataErrorField
            End Get
            Set(ByVal value As Boolean)
                Me.dataErrorField = value
                Me.RaisePropertyChanged("dataError")
            End Set
        End Property

        <XmlIgnore()>
        Public Property dataErrorSpecified() As Boolean
            Get
                Return Me.dataErrorFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.dataErrorFieldSpecified = value
                Me.RaisePropertyChanged("dataErrorSpecified")
            End Set
        End Property

        <XmlElement(Order:=1)>
        Public Property reasonForDataError() As MultilingualString
            Get
                Return Me.reasonForDataErrorField
            End Get
            Set(ByVal value As MultilingualString)
                Me.reasonForDataErrorField = value
                Me.RaisePropertyChanged("reasonForDataError")
            End Set
        End Property

        <XmlElement(Order:=2)>
        Public Property _dataValueExtension() As _ExtensionType
            Get
                Return Me._dataValueExtensionField
            End Get
            Set(ByVal value As _ExtensionType)
                Me._dataValueExtensionField = value
                Me.RaisePropertyChanged("_dataValueExtension")
            End Set
        End Property

        <XmlAttribute()>
        Public Property accuracy() As Single
            Get
                Return Me.accuracyField
            End Get
            Set(ByVal value As Single)
                Me.accuracyField = value
                Me.RaisePropertyChanged("accuracy")
            End Set
        End Property

        <XmlIgnore()>
        Public Property accuracySpecified() As Boolean
            Get
                Return Me.accuracyFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.accuracyFieldSpecified = value
                Me.RaisePropertyChanged("accuracySpecified")
            End Set
        End Property

        ''' <summary>
        ''' Setting computationalMethod alone leaves it unwritten until computationalMethodSpecified
        ''' is True; after a read, the flag tells whether the attribute was present.
        ''' </summary>
        <XmlAttribute()>
        Public Property computationalMethod() As ComputationMethodEnum
            Get
                Return Me.computationalMethodField
            End Get
            Set(ByVal value As ComputationMethodEnum)
                Me.computationalMethodField = value
                Me.RaisePropertyChanged("computationalMethod")
            End Set
        End Property

        <XmlIgnore()>
        Public Property computationalMethodSpecified() As Boolean
            Get
                Return Me.computationalMethodFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.computationalMethodFieldSpecified = value
                Me.RaisePropertyChanged("computationalMethodSpecified")
            End Set
        End Property

        ''' <summary>
        ''' Held as text under the xs:integer type, so a count of 7 is stored as "7". This class
        ''' does no parsing, so callers that compare or add counts must convert them first.
        ''' </summary>
        <XmlAttribute(DataType:="integer")>
        Public Property numberOfIncompleteInputs() As String
            Get
                Return Me.numberOfIncompleteInputsField
            End Get
            Set(ByVal value As String)
                Me.numberOfIncompleteInputsField = value
                Me.RaisePropertyChanged("numberOfIncompleteInputs")
            End Set
        End Property

        <XmlAttribute(DataType:="integer")>
        Public Property numberOfInputValuesUsed() As String
            Get
                Return Me.numberOfInputValuesUsedField
            End Get
            Set(ByVal value As String)
                Me.numberOfInputValuesUsedField = value
                Me.RaisePropertyChanged("numberOfInputValuesUsed")
            End Set
        End Property

        <XmlAttribute()>
        Public Property smoothingFactor() As Single
            Get
                Return Me.smoothingFactorField
            End Get
            Set(ByVal value As Single)
                Me.smoothingFactorField = value
                Me.RaisePropertyChanged("smoothingFactor")
            End Set
        End Property

        <XmlIgnore()>
        Public Property smoothingFactorSpecified() As Boolean
            Get
                Return Me.smoothingFactorFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.smoothingFactorFieldSpecified = value
                Me.RaisePropertyChanged("smoothingFactorSpecified")
            End Set
        End Property

        <XmlAttribute()>
        Public Property standardDeviation() As Single
            Get
                Return Me.standardDeviationField
            End Get
            Set(ByVal value As Single)
                Me.standardDeviationField = value
                Me.RaisePropertyChanged("standardDeviation")
            End Set
        End Property

        <XmlIgnore()>
        Public Property standardDeviationSpecified() As Boolean
            Get
                Return Me.standardDeviationFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.standardDeviationFieldSpecified = value
                Me.RaisePropertyChanged("standardDeviationSpecified")
            End Set
        End Property

        <XmlAttribute()>
        Public Property supplierCalculatedDataQuality() As Single
            Get
                Return Me.supplierCalculatedDataQualityField
            End Get
            Set(ByVal value As Single)
                Me.supplierCalculatedDataQualityField = value
                Me.RaisePropertyChanged("supplierCalculatedDataQuality")
            End Set
        End Property

        <XmlIgnore()>
        Public Property supplierCalculatedDataQualitySpecified() As Boolean
            Get
                Return Me.supplierCalculatedDataQualityFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.supplierCalculatedDataQualityFieldSpecified = value
                Me.RaisePropertyChanged("supplierCalculatedDataQualitySpecified")
            End Set
        End Property

        ''' <summary>
        ''' Single event for the whole DataValue hierarchy; WindSpeedValue and TrafficStatusValue
        ''' raise it through RaisePropertyChanged below.
        ''' </summary>
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    ''' <summary>
    ''' Traffic status reading whose XML type lives in the roadTrafficData namespace, although its
    ''' base DataValue sits in the common one. The status travels in an enum wrapper element,
    ''' followed by this class's extension element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>
    <System.SerializableAttribute()>
    <System.Diagnostics.DebuggerStepThroughAttribute()>
    <System.ComponentModel.DesignerCategoryAttribute("code")>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/roadTrafficData")>
    Public Class TrafficStatusValue
        Inherits DataValue

        ''' <summary>
        ''' Nothing omits the trafficStatusValue element on write. The wrapper is stored by
        ''' reference, so later edits to it fire no event on this value.
        ''' </summary>
        Private trafficStatusValueField As _TrafficStatusEnum

        Private _trafficStatusValueExtensionField As _ExtensionType

        <XmlElement(Order:=0)>
        Public Property trafficStatusValue() As _TrafficStatusEnum
            Get
                Return Me.trafficStatusValueField
            End Get
            Set(ByVal value As _TrafficStatusEnum)
                Me.trafficStatusValueField = value
                Me.RaisePropertyChanged("trafficStatusValue")
            End Set
        End Property

        <XmlElement(Order:=1)>
        Public Property _trafficStatusValueExtension() As _ExtensionType
            Get
                Return Me._trafficStatusValueExtensionField
            End Get
            Set(ByVal value As _ExtensionType)
                Me._trafficStatusValueExtensionField = value
                Me.RaisePropertyChanged("_trafficStatusValueExtension")
            End Set
        End Property
    End Class

End Namespace
