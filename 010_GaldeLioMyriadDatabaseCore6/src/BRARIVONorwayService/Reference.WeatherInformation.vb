' Maps weather observations to XML for XmlSerializer through four record classes derived from
' WeatherData: temperature, road surface condition, pressure and precipitation. Each record holds
' one detail object (Temperature, RoadSurfaceConditionMeasurements, Pressure or
' PrecipitationDetail) plus an optional extension element. XmlType places the records in the
' roadTrafficData XML namespace and the detail classes in the common namespace. Data moves from
' the outer record through its detail object down to value objects such as TemperatureValue, and
' the XmlElement Order values fix the element sequence the serializer writes. Every setter stores
' its field first and then raises PropertyChanged with the property's own name.
Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace BRARIVONorwayService
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/roadTrafficData")>  _
    Partial Public Class TemperatureInformation
        Inherits WeatherData
        
        ''' <summary>
        ''' Holds the nested temperature readings. XmlElement gives no explicit name, so the element
        ''' is named after the property, temperature, and renaming the property renames the XML
        ''' element. When this is Nothing, the element is omitted because it is not marked nullable.
        ''' </summary>
        Private temperatureField As Temperature
        
        ''' <summary>
        ''' Optional extension element, written second because of its Order value of 1. When it is
        ''' Nothing, no element is written.
        ''' </summary>
        Private _temperatureInformationExtensionField As _ExtensionType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property temperature() As Temperature
            Get
                Return Me.temperatureField
            End Get
            Set
                Me.temperatureField = value
                ' The field is stored before the notification, so a handler that reads temperature
                ' sees the new object. No equality check is made, so assigning the same reference
                ' again still raises the event.
                Me.RaisePropertyChanged("temperature")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property _temperatureInformationExtension() As _ExtensionType
            Get
                Return Me._temperatureInformationExtensionField
            End Get
            Set
                Me._temperatureInformationExtensionField = value
                ' The literal must match the property name exactly, including the leading
                ' underscore. Listeners that filter by name ignore any other string, so renaming
                ' the property without updating this literal stops their updates.
                Me.RaisePropertyChanged("_temperatureInformationExtension")
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>  _
    Partial Public Class Temperature
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Four optional readings share TemperatureValue. Each is written only when it is not
        ''' Nothing, in the fixed order air, dew point, maximum, minimum given by Order values 0 to
        ''' 3. For example, setting only maximumTemperature and minimumTemperature writes just those
        ''' two elements, with maximum first.
        ''' </summary>
        Private airTemperatureField As TemperatureValue
        
        Private dewPointTemperatureField As TemperatureValue
        
        Private maximumTemperatureField As TemperatureValue
        
        Private minimumTemperatureField As TemperatureValue
        
        ''' <summary>
        ''' The extension element comes last, with Order 4. XmlSerializer rejects the type if one
        ''' serialized member has an Order value and another does not, so any member added before it
        ''' needs its own Order value.
        ''' </summary>
        Private _temperatureExtensionField As _ExtensionType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property airTemperature() As TemperatureValue
            Get
                Return Me.airTemperatureField
            End Get
            Set
                Me.airTemperatureField = value
                Me.RaisePropertyChanged("airTemperature")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property dewPointTemperature() As TemperatureValue
            Get
                Return Me.dewPointTemperatureField
            End Get
            Set
                Me.dewPointTemperatureField = value
                ' Each setter raises a notification named after its own property, here
                ' dewPointTemperature. This lets a listener tell the four readings apart even
                ' though they share one type.
                Me.RaisePropertyChanged("dewPointTemperature")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property maximumTemperature() As TemperatureValue
            Get
                Return Me.maximumTemperatureField
            End Get
            Set
                Me.maximumTemperatureField = value
                Me.RaisePropertyChanged("maximumTemperature")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property minimumTemperature() As TemperatureValue
            Get
                Return Me.minimumTemperatureField
            End Get
            Set
                Me.minimumTemperatureField = value
                Me.RaisePropertyChanged("minimumTemperature")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property _temperatureExtension() As _ExtensionType
            Get
                Return Me._temperatureExtensionField
            End Get
            Set
                Me._temperatureExtensionField = value
                Me.RaisePropertyChanged("_temperatureExtension")
            End Set
        End Property
        
        ''' <summary>
        ''' Temperature has no Inherits clause, so it declares the event itself. The Implements
        ''' clause lets code that holds only an INotifyPropertyChanged reference subscribe to it.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' All notifications from the setters in this class pass through this one method. Because
        ''' it is Protected, derived classes can call it but outside code must go through the
        ''' setters.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Me is passed as the sender, and a new args object carries the name. RaiseEvent does
            ' nothing when no handler is attached, so no Nothing check is needed first.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/roadTrafficData")>  _
    Partial Public Class RoadSurfaceConditionInformation
        Inherits WeatherData
        
        ''' <summary>
        ''' XmlElement on an array flattens it: each item becomes its own
        ''' weatherRelatedRoadConditionType element directly under the parent, with no wrapper
        ''' element. An array of three items therefore writes three sibling elements, all before
        ''' roadSurfaceConditionMeasurements.
        ''' </summary>
        Private weatherRelatedRoadConditionTypeField() As _WeatherRelatedRoadConditionTypeEnum
        
        ''' <summary>
        ''' Holds the surface measurement values. Order 1 places it after every condition type
        ''' element and before the extension element.
        ''' </summary>
        Private roadSurfaceConditionMeasurementsField As RoadSurfaceConditionMeasurements
        
        Private _roadSurfaceConditionInformationExtensionField As _ExtensionType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("weatherRelatedRoadConditionType", IsNullable:=true, Order:=0)>  _
        Public Property weatherRelatedRoadConditionType() As _WeatherRelatedRoadConditionTypeEnum()
            Get
                ' Returns the stored array itself. Changing an item in place therefore alters this
                ' object without any PropertyChanged notification; only assigning an array through
                ' the setter raises one.
                Return Me.weatherRelatedRoadConditionTypeField
            End Get
            Set
                ' Because IsNullable is set, a Nothing entry inside the array is written as an
                ' empty element marked xsi:nil instead of being dropped. A Nothing array writes no
                ' elements at all.
                Me.weatherRelatedRoadConditionTypeField = value
                Me.RaisePropertyChanged("weatherRelatedRoadConditionType")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property roadSurfaceConditionMeasurements() As RoadSurfaceConditionMeasurements
            Get
                Return Me.roadSurfaceConditionMeasurementsField
            End Get
            Set
                Me.roadSurfaceConditionMeasurementsField = value
                Me.RaisePropertyChanged("roadSurfaceConditionMeasurements")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property _roadSurfaceConditionInformationExtension() As _ExtensionType
            Get
                Return Me._roadSurfaceConditionInformationExtensionField
            End Get
            Set
                Me._roadSurfaceConditionInformationExtensionField = value
                Me.RaisePropertyChanged("_roadSurfaceConditionInformationExtension")
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>  _
    Partial Public Class _WeatherRelatedRoadConditionTypeEnum
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Serialized as an XML attribute on the same element whose text is the enum value. When it
        ''' is Nothing, the attribute is left out.
        ''' </summary>
        Private _extendedValueField As String
        
        ''' <summary>
        ''' An enum is a value type, so this field is never Nothing. Until it is set, it holds the
        ''' enum's zero value, and that value is still written.
        ''' </summary>
        Private valueField As WeatherRelatedRoadConditionTypeEnum
        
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
        ''' XmlText makes the enum the text content of the element rather than a child element. The
        ''' serializer writes the member's name, or its XmlEnum name if one is declared, so each
        ''' item appears as an element containing that name plus the optional _extendedValue
        ''' attribute.
        ''' </summary>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As WeatherRelatedRoadConditionTypeEnum
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
                ' Raised as Value with a capital V, which is the property name, not the lower-case
                ' field name.
                Me.RaisePropertyChanged("Value")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>  _
    Partial Public Class RoadSurfaceConditionMeasurements
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Readings taken at given heights. Like the condition types above, they are flattened and
        ''' nullable, and Order 0 places all of them ahead of roadSurfaceTemperature.
        ''' </summary>
        Private temperatureBelowOrAboveRoadSurfaceField() As TemperatureBelowOrAboveRoadSurface
        
        ''' <summary>
        ''' Surface and protection temperatures reuse TemperatureValue, the same type as the
        ''' readings in Temperature.
        ''' </summary>
        Private roadSurfaceTemperatureField As TemperatureValue
        
        Private protectionTemperatureField As TemperatureValue
        
        ''' <summary>
        ''' Each measurement from here down to icePercentage is an optional object reference, and
        ''' any left as Nothing is omitted. For example, a record with only friction and
        ''' icePercentage set writes two elements: friction (Order 5) and then icePercentage (Order
        ''' 9).
        ''' </summary>
        Private deIcingApplicationRateField As ApplicationRateValue
        
        Private deIcingConcentrationField As KilogramsConcentrationValue
        
        Private frictionField As FrictionValue
        
        ''' <summary>
        ''' Snow depth, water film thickness and ice layer thickness all use
        ''' FloatingPointMetreDistanceValue. Only the element name tells them apart, so the compiler
        ''' cannot catch a value assigned to the wrong one of the three.
        ''' </summary>
        Private depthOfSnowField As FloatingPointMetreDistanceValue
        
        Private waterFilmThicknessField As FloatingPointMetreDistanceValue
        
        Private iceLayerThicknessField As FloatingPointMetreDistanceValue
        
        Private icePercentageField As PercentageValue
        
        ''' <summary>
        ''' This is the last element, at Order 10. Any new member needs an Order value that places
        ''' it where the XML sequence requires.
        ''' </summary>
        Private _roadSurfaceConditionMeasurementsExtensionField As _ExtensionType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("temperatureBelowOrAboveRoadSurface", IsNullable:=true, Order:=0)>  _
        Public Property temperatureBelowOrAboveRoadSurface() As TemperatureBelowOrAboveRoadSurface()
            Get
                Return Me.temperatureBelowOrAboveRoadSurfaceField
            End Get
            Set
                ' Assigning replaces the whole array reference; the old array is neither copied
                ' nor merged.
                Me.temperatureBelowOrAboveRoadSurfaceField = value
                Me.RaisePropertyChanged("temperatureBelowOrAboveRoadSurface")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property roadSurfaceTemperature() As TemperatureValue
            Get
                Return Me.roadSurfaceTemperatureField
            End Get
            Set
                Me.roadSurfaceTemperatureField = value
                Me.RaisePropertyChanged("roadSurfaceTemperature")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property protectionTemperature() As TemperatureValue
            Get
                Return Me.protectionTemperatureField
            End Get
            Set
                Me.protectionTemperatureField = value
                Me.RaisePropertyChanged("protectionTemperature")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property deIcingApplicationRate() As ApplicationRateValue
            Get
                Return Me.deIcingApplicationRateField
            End Get
            Set
                Me.deIcingApplicationRateField = value
                Me.RaisePropertyChanged("deIcingApplicationRate")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property deIcingConcentration() As KilogramsConcentrationValue
            Get
                Return Me.deIcingConcentrationField
            End Get
            Set
                Me.deIcingConcentrationField = value
                Me.RaisePropertyChanged("deIcingConcentration")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=5)>  _
        Public Property friction() As FrictionValue
            Get
                Return Me.frictionField
            End Get
            Set
                Me.frictionField = value
                Me.RaisePropertyChanged("friction")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=6)>  _
        Public Property depthOfSnow() As FloatingPointMetreDistanceValue
            Get
                Return Me.depthOfSnowField
            End Get
            Set
                Me.depthOfSnowField = value
                Me.RaisePropertyChanged("depthOfSnow")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=7)>  _
        Public Property waterFilmThickness() As FloatingPointMetreDistanceValue
            Get
                Return Me.waterFilmThicknessField
            End Get
            Set
                Me.waterFilmThicknessField = value
                Me.RaisePropertyChanged("waterFilmThickness")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=8)>  _
        Public Property iceLayerThickness() As FloatingPointMetreDistanceValue
            Get
                Return Me.iceLayerThicknessField
            End Get
            Set
                Me.iceLayerThicknessField = value
                Me.RaisePropertyChanged("iceLayerThickness")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=9)>  _
        Public Property icePercentage() As PercentageValue
            Get
                Return Me.icePercentageField
            End Get
            Set
                Me.icePercentageField = value
                Me.RaisePropertyChanged("icePercentage")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=10)>  _
        Public Property _roadSurfaceConditionMeasurementsExtension() As _ExtensionType
            Get
                Return Me._roadSurfaceConditionMeasurementsExtensionField
            End Get
            Set
                Me._roadSurfaceConditionMeasurementsExtensionField = value
                Me.RaisePropertyChanged("_roadSurfaceConditionMeasurementsExtension")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Every setter in this class calls this after storing its field. The sender is always this
        ''' measurements object, never the record that holds it.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>  _
    Partial Public Class TemperatureBelowOrAboveRoadSurface
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Single is a value type with no Specified companion, so the height is always written. An
        ''' instance with only its temperature set still writes a height of 0 before that
        ''' temperature.
        ''' </summary>
        Private heightBelowOrAboveRoadSurfaceField As Single
        
        ''' <summary>
        ''' Shares its name with the array property on RoadSurfaceConditionMeasurements but holds a
        ''' single TemperatureValue. The two are distinct elements under different parents.
        ''' </summary>
        Private temperatureBelowOrAboveRoadSurfaceField As TemperatureValue
        
        Private _temperatureBelowOrAboveRoadSurfaceExtensionField As _ExtensionType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property heightBelowOrAboveRoadSurface() As Single
            Get
                Return Me.heightBelowOrAboveRoadSurfaceField
            End Get
            Set
                Me.heightBelowOrAboveRoadSurfaceField = value
                ' Notifies even when the value is unchanged: setting 0.5 twice raises two events.
                Me.RaisePropertyChanged("heightBelowOrAboveRoadSurface")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property temperatureBelowOrAboveRoadSurface() As TemperatureValue
            Get
                Return Me.temperatureBelowOrAboveRoadSurfaceField
            End Get
            Set
                Me.temperatureBelowOrAboveRoadSurfaceField = value
                Me.RaisePropertyChanged("temperatureBelowOrAboveRoadSurface")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property _temperatureBelowOrAboveRoadSurfaceExtension() As _ExtensionType
            Get
                Return Me._temperatureBelowOrAboveRoadSurfaceExtensionField
            End Get
            Set
                Me._temperatureBelowOrAboveRoadSurfaceExtensionField = value
                Me.RaisePropertyChanged("_temperatureBelowOrAboveRoadSurfaceExtension")
            End Set
        End Property
        
        ''' <summary>
        ''' This class also has no Inherits clause, so it declares its own event to satisfy
        ''' INotifyPropertyChanged.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/roadTrafficData")>  _
    Partial Public Class PressureInformation
        Inherits WeatherData
        
        ''' <summary>
        ''' The single nested Pressure object. When it is Nothing, the record writes no pressure
        ''' element, and only the extension can follow.
        ''' </summary>
        Private pressureField As Pressure
        
        Private _pressureInformationExtensionField As _ExtensionType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property pressure() As Pressure
            Get
                Return Me.pressureField
            End Get
            Set
                Me.pressureField = value
                Me.RaisePropertyChanged("pressure")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property _pressureInformationExtension() As _ExtensionType
            Get
                Return Me._pressureInformationExtensionField
            End Get
            Set
                Me._pressureInformationExtensionField = value
                Me.RaisePropertyChanged("_pressureInformationExtension")
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>  _
    Partial Public Class Pressure
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' The only reading a Pressure holds; Pressure adds just the extension element after it.
        ''' </summary>
        Private pressureValueField As PressureValue
        
        Private _pressureExtensionField As _ExtensionType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property pressureValue() As PressureValue
            Get
                Return Me.pressureValueField
            End Get
            Set
                Me.pressureValueField = value
                ' Replacing pressureValue notifies listeners of this Pressure object only. A
                ' PressureInformation that holds this object raises nothing, because its own
                ' setter runs only when the whole Pressure object is replaced.
                Me.RaisePropertyChanged("pressureValue")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property _pressureExtension() As _ExtensionType
            Get
                Return Me._pressureExtensionField
            End Get
            Set
                Me._pressureExtensionField = value
                Me.RaisePropertyChanged("_pressureExtension")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/roadTrafficData")>  _
    Partial Public Class PrecipitationInformation
        Inherits WeatherData
        
        ''' <summary>
        ''' A Boolean cannot be Nothing, so on its own the serializer could not tell False apart
        ''' from never set. The Specified flag below makes that distinction.
        ''' </summary>
        Private noPrecipitationField As Boolean
        
        ''' <summary>
        ''' XmlSerializer pairs this flag with noPrecipitation by its name,
        ''' noPrecipitationSpecified. When it is False, the noPrecipitation element is left out.
        ''' When reading, the serializer sets it to True on finding the element.
        ''' </summary>
        Private noPrecipitationFieldSpecified As Boolean
        
        ''' <summary>
        ''' Written after noPrecipitation, as Order 1. Nothing here stops a record from carrying
        ''' both noPrecipitation set to True and a precipitationDetail.
        ''' </summary>
        Private precipitationDetailField As PrecipitationDetail
        
        Private _precipitationInformationExtensionField As _ExtensionType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property noPrecipitation() As Boolean
            Get
                Return Me.noPrecipitationField
            End Get
            Set
                ' Setting noPrecipitation does not set the flag. While noPrecipitationSpecified is
                ' still False, even a value of True is not written, so callers must set both.
                Me.noPrecipitationField = value
                Me.RaisePropertyChanged("noPrecipitation")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property noPrecipitationSpecified() As Boolean
            Get
                Return Me.noPrecipitationFieldSpecified
            End Get
            Set
                ' XmlIgnore keeps the flag itself out of the XML; it only decides whether
                ' noPrecipitation is written. Changing it raises a notification under its own
                ' name.
                Me.noPrecipitationFieldSpecified = value
                Me.RaisePropertyChanged("noPrecipitationSpecified")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property precipitationDetail() As PrecipitationDetail
            Get
                Return Me.precipitationDetailField
            End Get
            Set
                Me.precipitationDetailField = value
                Me.RaisePropertyChanged("precipitationDetail")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property _precipitationInformationExtension() As _ExtensionType
            Get
                Return Me._precipitationInformationExtensionField
            End Get
            Set
                Me._precipitationInformationExtensionField = value
                Me.RaisePropertyChanged("_precipitationInformationExtension")
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>  _
    Partial Public Class PrecipitationDetail
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Type, intensity grade and intensity are written in Order 0, 1 and 2. Nothing here limits
        ''' a detail to only one of the two intensity members, so both may appear together.
        ''' </summary>
        Private precipitationTypeField As _PrecipitationTypeEnum
        
        Private precipitationIntensityGradeField As _PrecipitationIntensityEnum
        
        Private precipitationIntensityField As PrecipitationIntensityValue
        
        ''' <summary>
        ''' Uses the same metre distance type as the snow depth and ice layer thickness in
        ''' RoadSurfaceConditionMeasurements.
        ''' </summary>
        Private depositionDepthField As FloatingPointMetreDistanceValue
        
        Private _precipitationDetailExtensionField As _ExtensionType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property precipitationType() As _PrecipitationTypeEnum
            Get
                Return Me.precipitationTypeField
            End Get
            Set
                Me.precipitationTypeField = value
                Me.RaisePropertyChanged("precipitationType")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property precipitationIntensityGrade() As _PrecipitationIntensityEnum
            Get
                Return Me.precipitationIntensityGradeField
            End Get
            Set
                Me.precipitationIntensityGradeField = value
                Me.RaisePropertyChanged("precipitationIntensityGrade")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property precipitationIntensity() As PrecipitationIntensityValue
            Get
                Return Me.precipitationIntensityField
            End Get
            Set
                Me.precipitationIntensityField = value
                Me.RaisePropertyChanged("precipitationIntensity")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property depositionDepth() As FloatingPointMetreDistanceValue
            Get
                Return Me.depositionDepthField
            End Get
            Set
                Me.depositionDepthField = value
                Me.RaisePropertyChanged("depositionDepth")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property _precipitationDetailExtension() As _ExtensionType
            Get
                Return Me._precipitationDetailExtensionField
            End Get
            Set
                Me._precipitationDetailExtensionField = value
                Me.RaisePropertyChanged("_precipitationDetailExtension")
            End Set
        End Property
        
        ''' <summary>
        ''' Handlers attached to a PrecipitationDetail are separate from those on the
        ''' PrecipitationInformation that holds it. Changing precipitationType here notifies only
        ''' this object's handlers.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' The event is raised synchronously on the calling thread, so a slow handler delays
            ' the setter that triggered it.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
End Namespace
