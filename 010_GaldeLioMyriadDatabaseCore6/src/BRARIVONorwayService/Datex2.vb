' Defines XML-serializable classes for road traffic data: emission details, axle counts and
' weights, lanes, and an indexed wrapper around measurement characteristics. An XmlSerializer maps
' each property to an element or attribute from its System.Xml.Serialization attributes, and it
' writes and expects child elements in ascending Order value. Every class keeps its data in
' private fields behind properties whose setters store the value and then raise PropertyChanged
' with the property's name, so bound views see each change. The classes whose names begin with an
' underscore and end in Enum pair an enum written as element text with an optional string
' attribute, and the other classes hold these wrappers plus an optional extension element.
Option Explicit On
Option Strict On

Namespace BRARIVONorwayService
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://datex2.eu/schema/3/common")>  _
    Partial Public Class NumberOfAxlesCharacteristic
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Order 0 makes this the first child element, so the serializer writes it before
        ''' numberOfAxles and expects it first when reading.
        ''' </summary>
        Private comparisonOperatorField As _ComparisonOperatorEnum
        
        ''' <summary>
        ''' Kept as a String although its XML type is nonNegativeInteger, so the text passes through
        ''' as written and no .NET numeric range limits it; nothing in this class checks that it
        ''' holds only digits.
        ''' </summary>
        Private numberOfAxlesField As String
        
        ''' <summary>
        ''' Optional extension element, written last because of Order 2; when it is Nothing the
        ''' serializer writes no element for it.
        ''' </summary>
        Private _numberOfAxlesCharacteristicExtensionField As _ExtensionType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property comparisonOperator() As _ComparisonOperatorEnum
            Get
                Return Me.comparisonOperatorField
            End Get
            Set
                ' The field is assigned before the event is raised, so a handler that reads the
                ' property back sees the new value; the event fires on every set, even when the
                ' value is unchanged.
                Me.comparisonOperatorField = value
                Me.RaisePropertyChanged("comparisonOperator")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=1)>  _
        Public Property numberOfAxles() As String
            Get
                Return Me.numberOfAxlesField
            End Get
            Set
                Me.numberOfAxlesField = value
                ' The literal must match the property name exactly; a rename that misses this
                ' string leaves listeners waiting for a name that is never raised.
                Me.RaisePropertyChanged("numberOfAxles")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property _numberOfAxlesCharacteristicExtension() As _ExtensionType
            Get
                Return Me._numberOfAxlesCharacteristicExtensionField
            End Get
            Set
                Me._numberOfAxlesCharacteristicExtensionField = value
                Me.RaisePropertyChanged("_numberOfAxlesCharacteristicExtension")
            End Set
        End Property
        
        ''' <summary>
        ''' Subscribers are kept in the hidden PropertyChangedEvent field that Visual Basic declares
        ''' for this event, and RaisePropertyChanged reads that field directly.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Copying the delegate into a local first means a subscriber removed on another thread
            ' between the test and the call cannot leave a Nothing delegate to be invoked.
            Dim changedHandler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            ' With no subscribers the delegate is Nothing, and setting a property then only stores
            ' the value.
            If (Not (changedHandler) Is Nothing) Then
                ' This instance is passed as sender along with the name, so one handler can serve
                ' many objects and still tell which object and property changed.
                changedHandler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://datex2.eu/schema/3/common")>  _
    Partial Public Class Emissions
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Order 0, so the Euro classification element comes before any emissionClassificationOther
        ''' entries.
        ''' </summary>
        Private emissionClassificationEuroField As _EmissionClassificationEuroEnum
        
        ''' <summary>
        ''' Each array item becomes its own repeated element. IsNullable lets an item that is
        ''' Nothing be written as an empty element marked xsi:nil instead of being skipped, while a
        ''' Nothing array writes no elements at all.
        ''' </summary>
        Private emissionClassificationOtherField() As String
        
        ''' <summary>
        ''' Order 2 puts this after every emissionClassificationOther item; for example a Euro
        ''' class, then two other entries, then the level, in that sequence.
        ''' </summary>
        Private emissionLevelField As _LowEmissionLevelEnum
        
        ''' <summary>
        ''' Optional extension, last in the element order; Nothing writes no element.
        ''' </summary>
        Private _emissionsExtensionField As _ExtensionType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property emissionClassificationEuro() As _EmissionClassificationEuroEnum
            Get
                Return Me.emissionClassificationEuroField
            End Get
            Set
                Me.emissionClassificationEuroField = value
                Me.RaisePropertyChanged("emissionClassificationEuro")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("emissionClassificationOther", IsNullable:=true, Order:=1)>  _
        Public Property emissionClassificationOther() As String()
            Get
                ' The stored array itself is returned, so changing its items in place alters this
                ' object without raising PropertyChanged; only assigning a new array raises it.
                Return Me.emissionClassificationOtherField
            End Get
            Set
                Me.emissionClassificationOtherField = value
                Me.RaisePropertyChanged("emissionClassificationOther")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property emissionLevel() As _LowEmissionLevelEnum
            Get
                Return Me.emissionLevelField
            End Get
            Set
                Me.emissionLevelField = value
                Me.RaisePropertyChanged("emissionLevel")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property _emissionsExtension() As _ExtensionType
            Get
                Return Me._emissionsExtensionField
            End Get
            Set
                Me._emissionsExtensionField = value
                Me.RaisePropertyChanged("_emissionsExtension")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Same copy, test and raise pattern as the other classes, and it keeps the same thread
            ' behaviour.
            Dim changedHandler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (changedHandler) Is Nothing) Then
                changedHandler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://datex2.eu/schema/3/common")>  _
    Partial Public Class _EmissionClassificationEuroEnum
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Written as an XML attribute on the same element whose text is Value; a Nothing string
        ''' leaves the attribute out.
        ''' </summary>
        Private _extendedValueField As String
        
        ''' <summary>
        ''' Written as the element's text using the enum member's XML name; a new instance holds the
        ''' enum's zero value until set, and that value is still written.
        ''' </summary>
        Private valueField As EmissionClassificationEuroEnum
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property _extendedValue() As String
            Get
                Return Me._extendedValueField
            End Get
            Set
                Me._extendedValueField = value
                ' The name passed is the .NET property name, not the XML attribute it maps to, so
                ' listeners must watch "_extendedValue".
                Me.RaisePropertyChanged("_extendedValue")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As EmissionClassificationEuroEnum
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
                ' Raised as "Value", the property name, even though the value appears in the XML
                ' as element text rather than under any name.
                Me.RaisePropertyChanged("Value")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim changedHandler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (changedHandler) Is Nothing) Then
                changedHandler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://datex2.eu/schema/3/common")>  _
    Partial Public Class _LowEmissionLevelEnum
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Same role as in the Euro wrapper: an optional attribute beside the enum text, omitted
        ''' when Nothing.
        ''' </summary>
        Private _extendedValueField As String
        
        ''' <summary>
        ''' Serialized as the element text; with no Specified flag the text is written on every
        ''' serialization, the zero value included when never set.
        ''' </summary>
        Private valueField As LowEmissionLevelEnum
        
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
        Public Property Value() As LowEmissionLevelEnum
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
                ' Setting Value does not touch _extendedValue; both are stored and raised
                ' separately.
                Me.RaisePropertyChanged("Value")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim changedHandler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (changedHandler) Is Nothing) Then
                changedHandler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://datex2.eu/schema/3/locationReferencing")>  _
    Partial Public Class Lane
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' A String with XML type integer, so negative or very large lane numbers pass through as
        ''' text; Nothing leaves the element out.
        ''' </summary>
        Private laneNumberField As String
        
        ''' <summary>
        ''' Wraps the lane's usage enum together with its optional extended attribute; written
        ''' second because of Order 1.
        ''' </summary>
        Private laneUsageField As _LaneEnum
        
        ''' <summary>
        ''' Optional extension, written after laneUsage; Nothing writes no element.
        ''' </summary>
        Private _laneExtensionField As _ExtensionType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="integer", Order:=0)>  _
        Public Property laneNumber() As String
            Get
                Return Me.laneNumberField
            End Get
            Set
                Me.laneNumberField = value
                Me.RaisePropertyChanged("laneNumber")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property laneUsage() As _LaneEnum
            Get
                Return Me.laneUsageField
            End Get
            Set
                Me.laneUsageField = value
                Me.RaisePropertyChanged("laneUsage")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property _laneExtension() As _ExtensionType
            Get
                Return Me._laneExtensionField
            End Get
            Set
                Me._laneExtensionField = value
                Me.RaisePropertyChanged("_laneExtension")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim changedHandler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (changedHandler) Is Nothing) Then
                changedHandler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://datex2.eu/schema/3/locationReferencing")>  _
    Partial Public Class _LaneEnum
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private _extendedValueField As String
        
        ''' <summary>
        ''' The enum written as element text; its zero value is written when it was never set.
        ''' </summary>
        Private valueField As LaneEnum
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property _extendedValue() As String
            Get
                Return Me._extendedValueField
            End Get
            Set
                Me._extendedValueField = value
                ' Raised even when the new string equals the old one, as in every setter here.
                Me.RaisePropertyChanged("_extendedValue")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As LaneEnum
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
            Dim changedHandler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (changedHandler) Is Nothing) Then
                changedHandler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://datex2.eu/schema/3/roadTrafficData")>  _
    Partial Public Class AxleCharacteristics
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' A Single defaults to 0, which the serializer cannot tell apart from an unset weight, so
        ''' maximumWeightFieldSpecified records whether the element should exist.
        ''' </summary>
        Private maximumWeightField As Single
        
        ''' <summary>
        ''' XmlSerializer pairs a Boolean property named maximumWeightSpecified with maximumWeight
        ''' by name: when it is False the weight element is not written, and when reading it is set
        ''' True if the element is found.
        ''' </summary>
        Private maximumWeightFieldSpecified As Boolean
        
        ''' <summary>
        ''' Works like the maximum pair; each weight is written only when its own flag is True, so
        ''' the output can hold either, both or neither.
        ''' </summary>
        Private minimumWeightField As Single
        
        ''' <summary>
        ''' Paired by name with minimumWeight just as the maximum flag is paired with maximumWeight;
        ''' no check here keeps the minimum at or below the maximum.
        ''' </summary>
        Private minimumWeightFieldSpecified As Boolean
        
        ''' <summary>
        ''' Optional extension, written after both weights; Nothing writes no element.
        ''' </summary>
        Private _axleCharacteristicsExtensionField As _ExtensionType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property maximumWeight() As Single
            Get
                Return Me.maximumWeightField
            End Get
            Set
                ' Setting the weight alone does not set its flag; for example, assigning 11.5
                ' writes nothing for it until maximumWeightSpecified is also set True, and then
                ' the element carries 11.5.
                Me.maximumWeightField = value
                Me.RaisePropertyChanged("maximumWeight")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property maximumWeightSpecified() As Boolean
            Get
                Return Me.maximumWeightFieldSpecified
            End Get
            Set
                ' Setting this False hides the weight from output without clearing
                ' maximumWeightField, so the old number reappears if the flag is set True again.
                Me.maximumWeightFieldSpecified = value
                Me.RaisePropertyChanged("maximumWeightSpecified")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property minimumWeight() As Single
            Get
                Return Me.minimumWeightField
            End Get
            Set
                Me.minimumWeightField = value
                Me.RaisePropertyChanged("minimumWeight")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property minimumWeightSpecified() As Boolean
            Get
                Return Me.minimumWeightFieldSpecified
            End Get
            Set
                ' Changing a flag raises its own event name, so a listener for minimumWeight alone
                ' is not told when the weight is hidden or shown.
                Me.minimumWeightFieldSpecified = value
                Me.RaisePropertyChanged("minimumWeightSpecified")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property _axleCharacteristicsExtension() As _ExtensionType
            Get
                Return Me._axleCharacteristicsExtensionField
            End Get
            Set
                Me._axleCharacteristicsExtensionField = value
                Me.RaisePropertyChanged("_axleCharacteristicsExtension")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim changedHandler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (changedHandler) Is Nothing) Then
                changedHandler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://datex2.eu/schema/3/roadTrafficData")>  _
    Partial Public Class _MeasurementSiteIndexMeasurementSpecificCharacteristics
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' The wrapped characteristics, written as the single child element; when Nothing, the
        ''' wrapper element carries only its index attribute.
        ''' </summary>
        Private measurementSpecificCharacteristicsField As MeasurementSpecificCharacteristics
        
        ''' <summary>
        ''' Written as an index attribute on the wrapper element; as an Integer with no Specified
        ''' flag it is always written, and it is 0 if never set.
        ''' </summary>
        Private indexField As Integer
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property measurementSpecificCharacteristics() As MeasurementSpecificCharacteristics
            Get
                Return Me.measurementSpecificCharacteristicsField
            End Get
            Set
                Me.measurementSpecificCharacteristicsField = value
                Me.RaisePropertyChanged("measurementSpecificCharacteristics")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property index() As Integer
            Get
                Return Me.indexField
            End Get
            Set
                Me.indexField = value
                ' Changing the index does not reorder anything by itself; it only stores the
                ' number and raises the event.
                Me.RaisePropertyChanged("index")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' The local copy guards against the last subscriber being removed between the test and
            ' the call, as in the other classes.
            Dim changedHandler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (changedHandler) Is Nothing) Then
                changedHandler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
End Namespace
