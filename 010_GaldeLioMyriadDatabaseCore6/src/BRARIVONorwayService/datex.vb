' Maps XML elements for weather readings (precipitation type and intensity, pollution, humidity)
' and road traffic readings (travel times, traffic status) onto objects that XmlSerializer reads
' and writes. Two shapes of class recur. Small wrappers carry one enum value as the element's text
' plus an optional _extendedValue attribute. Records list child elements that XmlSerializer emits
' in the sequence set by each Order value. Every setter stores the new value first and then raises
' PropertyChanged with the property's name, so a listener that reads the property inside its
' handler sees the new value. Records deriving from WeatherData or BasicData raise through the
' RaisePropertyChanged they inherit and declare no event of their own.
Imports System.Xml.Serialization

Namespace BRARIVONorwayService
    
    ''' <summary>
    ''' Wraps a PrecipitationTypeEnum so it can travel as element text with a free-form string
    ''' beside it. DebuggerStepThrough makes the debugger step over these accessors, and
    ''' Serializable allows runtime serialization in addition to XML.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>  _
    Public Class _PrecipitationTypeEnum
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Backs the _extendedValue attribute and stays Nothing until set. XmlSerializer omits an
        ''' attribute whose value is Nothing, so an unset value yields an element with text only.
        ''' </summary>
        Private _extendedValueField As String
        
        ''' <summary>
        ''' Holds the enum written as the element's text. Until assigned it is the enum's zero
        ''' value, so a fresh wrapper serializes that member rather than an empty element. On
        ''' reading, text that names no enum member makes XmlSerializer throw.
        ''' </summary>
        Private valueField As PrecipitationTypeEnum
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property _extendedValue() As String
            Get
                Return Me._extendedValueField
            End Get
            Set
                ' No comparison with the old value is made, so assigning the same string twice
                ' raises PropertyChanged twice.
                Me._extendedValueField = value
                ' Listeners filter on this literal, so it must match the property name exactly;
                ' renaming the property without updating the string would silently stop their
                ' updates.
                Me.RaisePropertyChanged("_extendedValue")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As PrecipitationTypeEnum
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
                ' Also fires during deserialization when XmlSerializer assigns the text, though a
                ' newly created instance normally has no subscribers yet.
                Me.RaisePropertyChanged("Value")
            End Set
        End Property
        
        ''' <summary>
        ''' Declaring the event makes VB create the hidden PropertyChangedEvent delegate field that
        ''' RaisePropertyChanged reads.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Protected, so only this type and any subclass can fire the event; each setter passes its
        ''' own property name.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Copies the delegate into a local so that a handler removed on another thread between
            ' the test and the call cannot leave Nothing to invoke.
            Dim handler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            ' With no subscribers the delegate field is Nothing and the method returns without
            ' effect.
            If (Not (handler) Is Nothing) Then
                ' Invokes each attached handler in turn, passing this instance as sender.
                handler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>  _
    Public Class _PrecipitationIntensityEnum
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Same wrapper shape as the precipitation-type wrapper, but for
        ''' PrecipitationIntensityEnum: the enum goes out as element text and the string goes out as
        ''' an optional attribute.
        ''' </summary>
        Private _extendedValueField As String
        
        ''' <summary>
        ''' Defaults to the enum's zero value; nothing here tells an unset value from a deliberately
        ''' chosen zero member.
        ''' </summary>
        Private valueField As PrecipitationIntensityEnum
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property _extendedValue() As String
            Get
                Return Me._extendedValueField
            End Get
            Set
                Me._extendedValueField = value
                ' Listeners receive the name with its leading underscore, matching the property as
                ' declared.
                Me.RaisePropertyChanged("_extendedValue")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As PrecipitationIntensityEnum
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
                ' Raised after the store, so a handler reading Value gets the intensity just
                ' assigned.
                Me.RaisePropertyChanged("Value")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Takes the local snapshot before testing, the same guard used by the other wrappers,
            ' so the null test and the call see one delegate.
            Dim handler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (handler) Is Nothing) Then
                handler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/roadTrafficData")>  _
    Public Class PollutionInformation
        Inherits WeatherData
        
        ''' <summary>
        ''' Holds any number of Pollution records. XmlElement names the items "pollution" with no
        ''' wrapper element, so an array of three becomes three sibling pollution elements, and
        ''' Nothing or an empty array writes none.
        ''' </summary>
        Private pollutionField() As Pollution
        
        ''' <summary>
        ''' Optional extension block, written after every pollution element because of Order 1;
        ''' Nothing omits it.
        ''' </summary>
        Private _pollutionInformationExtensionField As _ExtensionType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("pollution", Order:=0)>  _
        Public Property pollution() As Pollution()
            Get
                Return Me.pollutionField
            End Get
            Set
                ' Only replacing the whole array raises PropertyChanged. The getter hands back
                ' this same array, so changing one of its items alters this object without any
                ' notification.
                Me.pollutionField = value
                ' RaisePropertyChanged here is inherited from WeatherData, which is why this class
                ' declares no event.
                Me.RaisePropertyChanged("pollution")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property _pollutionInformationExtension() As _ExtensionType
            Get
                Return Me._pollutionInformationExtensionField
            End Get
            Set
                Me._pollutionInformationExtensionField = value
                Me.RaisePropertyChanged("_pollutionInformationExtension")
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>  _
    Public Class Pollution
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Pairs a pollutant kind with its concentration. Order fixes the child sequence as
        ''' pollutantType, pollutantConcentration, then the extension. Once any element member
        ''' carries Order, XmlSerializer rejects the type unless all of them do, so a new element
        ''' property needs one too.
        ''' </summary>
        Private pollutantTypeField As _PollutantTypeEnum
        
        ''' <summary>
        ''' Stored as a MicrogramsConcentrationValue object; nothing here requires it or checks it
        ''' against the pollutant type.
        ''' </summary>
        Private pollutantConcentrationField As MicrogramsConcentrationValue
        
        Private _pollutionExtensionField As _ExtensionType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property pollutantType() As _PollutantTypeEnum
            Get
                Return Me.pollutantTypeField
            End Get
            Set
                Me.pollutantTypeField = value
                ' Fires whenever a new wrapper is assigned; changes made later inside that wrapper
                ' raise only the wrapper's own PropertyChanged, not this one.
                Me.RaisePropertyChanged("pollutantType")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property pollutantConcentration() As MicrogramsConcentrationValue
            Get
                Return Me.pollutantConcentrationField
            End Get
            Set
                Me.pollutantConcentrationField = value
                ' Notifies with "pollutantConcentration", the same name used in the XML element.
                Me.RaisePropertyChanged("pollutantConcentration")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property _pollutionExtension() As _ExtensionType
            Get
                Return Me._pollutionExtensionField
            End Get
            Set
                Me._pollutionExtensionField = value
                ' Assigning Nothing still raises the event and drops the element from the next
                ' serialization.
                Me.RaisePropertyChanged("_pollutionExtension")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Mirrors the wrapper classes' raiser because Pollution derives directly from Object and
        ''' has no base class to supply one.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim handler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (handler) Is Nothing) Then
                ' Runs synchronously on the setter's thread, so a slow handler delays the
                ' assignment's return.
                handler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>  _
    Public Class _PollutantTypeEnum
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Wrapper for PollutantTypeEnum that lets a Pollution record carry its pollutant kind as
        ''' text, together with an optional extended string attribute.
        ''' </summary>
        Private _extendedValueField As String
        
        ''' <summary>
        ''' Zero-valued until set, like the other wrapper value fields.
        ''' </summary>
        Private valueField As PollutantTypeEnum
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property _extendedValue() As String
            Get
                Return Me._extendedValueField
            End Get
            Set
                Me._extendedValueField = value
                ' Notifies even when the new string equals the current one.
                Me.RaisePropertyChanged("_extendedValue")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As PollutantTypeEnum
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
                ' Raised once per assignment, including when XmlSerializer fills the wrapper
                ' during reading.
                Me.RaisePropertyChanged("Value")
            End Set
        End Property
        
        ''' <summary>
        ''' Implements INotifyPropertyChanged so binding frameworks can watch each pollutant-type
        ''' wrapper on its own.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Local copy taken so the null test and the invocation use the same delegate.
            Dim handler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (handler) Is Nothing) Then
                handler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/roadTrafficData")>  _
    Public Class HumidityInformation
        Inherits WeatherData
        
        ''' <summary>
        ''' Holds a single Humidity, unlike PollutionInformation's array. Elements inherited from
        ''' WeatherData come first, because XmlSerializer writes base-class members before those
        ''' declared in the derived class.
        ''' </summary>
        Private humidityField As Humidity
        
        Private _humidityInformationExtensionField As _ExtensionType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property humidity() As Humidity
            Get
                Return Me.humidityField
            End Get
            Set
                Me.humidityField = value
                ' Uses the inherited raiser; replacing the Humidity object notifies here, but
                ' editing its relativeHumidity notifies only on that Humidity instance.
                Me.RaisePropertyChanged("humidity")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property _humidityInformationExtension() As _ExtensionType
            Get
                Return Me._humidityInformationExtensionField
            End Get
            Set
                Me._humidityInformationExtensionField = value
                ' Setting Nothing removes the extension element from output.
                Me.RaisePropertyChanged("_humidityInformationExtension")
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>  _
    Public Class Humidity
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Relative humidity as a PercentageValue object; no range is enforced here, so values
        ''' outside 0 to 100 pass through unchanged.
        ''' </summary>
        Private relativeHumidityField As PercentageValue
        
        Private _humidityExtensionField As _ExtensionType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property relativeHumidity() As PercentageValue
            Get
                Return Me.relativeHumidityField
            End Get
            Set
                Me.relativeHumidityField = value
                ' Notifies listeners of this Humidity, not the HumidityInformation that holds it.
                Me.RaisePropertyChanged("relativeHumidity")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property _humidityExtension() As _ExtensionType
            Get
                Return Me._humidityExtensionField
            End Get
            Set
                Me._humidityExtensionField = value
                ' Extension follows relativeHumidity because of Order 1.
                Me.RaisePropertyChanged("_humidityExtension")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Same snapshot-then-invoke sequence as the other self-contained classes.
            Dim handler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (handler) Is Nothing) Then
                handler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/roadTrafficData")>  _
    Public Class TravelTimeData
        Inherits BasicData
        
        ''' <summary>
        ''' Nine fields serialize with Order 0 through 8, after the elements inherited from
        ''' BasicData. The trend and type wrappers come first, then the vehicle types, four
        ''' durations, the free-flow speed and the extension.
        ''' </summary>
        Private travelTimeTrendTypeField As _TravelTimeTrendTypeEnum
        
        Private travelTimeTypeField As _TravelTimeTypeEnum
        
        ''' <summary>
        ''' IsNullable on this array keeps Nothing items. For example, an array of one wrapper
        ''' followed by Nothing writes two vehicleType elements, the second marked xsi:nil="true"
        ''' rather than dropped.
        ''' </summary>
        Private vehicleTypeField() As _VehicleTypeEnum
        
        ''' <summary>
        ''' No duration is derived from another. Assigning durations of 300 to travelTime and 240 to
        ''' freeFlowTravelTime leaves travelTimeDelay at whatever was set, not 60.
        ''' </summary>
        Private travelTimeField As DurationValue
        
        Private freeFlowTravelTimeField As DurationValue
        
        Private normallyExpectedTravelTimeField As DurationValue
        
        Private travelTimeDelayField As DurationValue
        
        ''' <summary>
        ''' Stored independently of every duration; nothing recalculates a speed or time from the
        ''' others.
        ''' </summary>
        Private freeFlowSpeedField As SpeedValue
        
        Private _travelTimeDataExtensionField As _ExtensionType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property travelTimeTrendType() As _TravelTimeTrendTypeEnum
            Get
                Return Me.travelTimeTrendTypeField
            End Get
            Set
                Me.travelTimeTrendTypeField = value
                ' Inherited raiser; the trend wrapper's own inner changes are not forwarded here.
                Me.RaisePropertyChanged("travelTimeTrendType")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property travelTimeType() As _TravelTimeTypeEnum
            Get
                Return Me.travelTimeTypeField
            End Get
            Set
                Me.travelTimeTypeField = value
                Me.RaisePropertyChanged("travelTimeType")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("vehicleType", IsNullable:=true, Order:=2)>  _
        Public Property vehicleType() As _VehicleTypeEnum()
            Get
                Return Me.vehicleTypeField
            End Get
            Set
                Me.vehicleTypeField = value
                ' Replacing the array notifies, but assigning an item inside the returned array
                ' does not.
                Me.RaisePropertyChanged("vehicleType")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property travelTime() As DurationValue
            Get
                Return Me.travelTimeField
            End Get
            Set
                Me.travelTimeField = value
                ' Only travelTime is announced; dependent displays that show a delay must read
                ' travelTimeDelay separately.
                Me.RaisePropertyChanged("travelTime")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property freeFlowTravelTime() As DurationValue
            Get
                Return Me.freeFlowTravelTimeField
            End Get
            Set
                Me.freeFlowTravelTimeField = value
                Me.RaisePropertyChanged("freeFlowTravelTime")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=5)>  _
        Public Property normallyExpectedTravelTime() As DurationValue
            Get
                Return Me.normallyExpectedTravelTimeField
            End Get
            Set
                Me.normallyExpectedTravelTimeField = value
                Me.RaisePropertyChanged("normallyExpectedTravelTime")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=6)>  _
        Public Property travelTimeDelay() As DurationValue
            Get
                Return Me.travelTimeDelayField
            End Get
            Set
                Me.travelTimeDelayField = value
                ' Notifies for the delay alone, even if other durations would be inconsistent with
                ' it.
                Me.RaisePropertyChanged("travelTimeDelay")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=7)>  _
        Public Property freeFlowSpeed() As SpeedValue
            Get
                Return Me.freeFlowSpeedField
            End Get
            Set
                Me.freeFlowSpeedField = value
                ' Element Order 7 puts the speed after all four durations.
                Me.RaisePropertyChanged("freeFlowSpeed")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=8)>  _
        Public Property _travelTimeDataExtension() As _ExtensionType
            Get
                Return Me._travelTimeDataExtensionField
            End Get
            Set
                Me._travelTimeDataExtensionField = value
                ' Extension is last (Order 8), so any new element must be given an Order that
                ' keeps the sequence consistent.
                Me.RaisePropertyChanged("_travelTimeDataExtension")
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/roadTrafficData")>  _
    Public Class _TravelTimeTrendTypeEnum
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Wrapper carrying TravelTimeTrendTypeEnum as text. Its XmlType namespace is
        ''' roadTrafficData, unlike the common namespace of the precipitation and pollutant
        ''' wrappers.
        ''' </summary>
        Private _extendedValueField As String
        
        ''' <summary>
        ''' Starts at the enum's zero value, which is what gets written if nobody assigns it.
        ''' </summary>
        Private valueField As TravelTimeTrendTypeEnum
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property _extendedValue() As String
            Get
                Return Me._extendedValueField
            End Get
            Set
                Me._extendedValueField = value
                ' Raises even when the value is set to Nothing, which also drops the attribute.
                Me.RaisePropertyChanged("_extendedValue")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As TravelTimeTrendTypeEnum
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
                ' Notifies after storing the new trend value.
                Me.RaisePropertyChanged("Value")
            End Set
        End Property
        
        ''' <summary>
        ''' Each wrapper instance has its own subscriber list, independent of the TravelTimeData
        ''' holding it.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Snapshot guards against a handler being detached mid-call.
            Dim handler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (handler) Is Nothing) Then
                handler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/roadTrafficData")>  _
    Public Class _TravelTimeTypeEnum
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Wrapper for TravelTimeTypeEnum, also in the roadTrafficData namespace, with the same
        ''' text-plus-attribute XML shape.
        ''' </summary>
        Private _extendedValueField As String
        
        ''' <summary>
        ''' Zero-valued until assigned.
        ''' </summary>
        Private valueField As TravelTimeTypeEnum
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property _extendedValue() As String
            Get
                Return Me._extendedValueField
            End Get
            Set
                Me._extendedValueField = value
                ' The name sent includes the underscore, matching the declared property.
                Me.RaisePropertyChanged("_extendedValue")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As TravelTimeTypeEnum
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
                ' Raised even if the same enum value is assigned again.
                Me.RaisePropertyChanged("Value")
            End Set
        End Property
        
        ''' <summary>
        ''' Backs the hidden delegate field read by RaisePropertyChanged below.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Copy first, then test, so a handler removed concurrently cannot cause a Nothing
            ' invocation.
            Dim handler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (handler) Is Nothing) Then
                handler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/roadTrafficData")>  _
    Public Class TrafficStatus
        Inherits BasicData
        
        ''' <summary>
        ''' Pairs a traffic trend wrapper with a TrafficStatusValue, written in that order and
        ''' followed by the extension; inherited BasicData elements precede all three.
        ''' </summary>
        Private trafficTrendTypeField As _TrafficTrendTypeEnum
        
        ''' <summary>
        ''' Held as a TrafficStatusValue object rather than an enum wrapper, so its own fields
        ''' decide the XML shape.
        ''' </summary>
        Private trafficStatusField As TrafficStatusValue
        
        Private _trafficStatusExtensionField As _ExtensionType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property trafficTrendType() As _TrafficTrendTypeEnum
            Get
                Return Me.trafficTrendTypeField
            End Get
            Set
                Me.trafficTrendTypeField = value
                ' Inherited raiser from BasicData.
                Me.RaisePropertyChanged("trafficTrendType")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property trafficStatus() As TrafficStatusValue
            Get
                Return Me.trafficStatusField
            End Get
            Set
                Me.trafficStatusField = value
                ' Notifies on replacement of the status object only.
                Me.RaisePropertyChanged("trafficStatus")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property _trafficStatusExtension() As _ExtensionType
            Get
                Return Me._trafficStatusExtensionField
            End Get
            Set
                Me._trafficStatusExtensionField = value
                ' Nothing assigned here removes the extension element.
                Me.RaisePropertyChanged("_trafficStatusExtension")
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>  _
    Public Class _TrafficTrendTypeEnum
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Trend wrapper declared in the common namespace although TrafficStatus, its user, is in
        ''' roadTrafficData, so the two XmlType namespaces differ.
        ''' </summary>
        Private _extendedValueField As String
        
        ''' <summary>
        ''' Defaults to the enum's zero value.
        ''' </summary>
        Private valueField As TrafficTrendTypeEnum
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property _extendedValue() As String
            Get
                Return Me._extendedValueField
            End Get
            Set
                Me._extendedValueField = value
                ' Notifies with the underscored name.
                Me.RaisePropertyChanged("_extendedValue")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As TrafficTrendTypeEnum
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
                ' Raised after storing the trend value.
                Me.RaisePropertyChanged("Value")
            End Set
        End Property
        
        ''' <summary>
        ''' Subscribers attach per instance.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim handler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            ' No subscribers means the field is Nothing and nothing is raised.
            If (Not (handler) Is Nothing) Then
                ' Sender is this wrapper, not the TrafficStatus that holds it.
                handler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
End Namespace
