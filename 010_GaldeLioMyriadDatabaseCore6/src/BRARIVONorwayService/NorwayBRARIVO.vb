' Defines the object model that XmlSerializer maps to and from elements of the DATEX II
' location-referencing namespace: altitude and position confidence, location references and
' supplementary positional descriptions. Each class keeps one private field per property, and each
' setter stores the value and then raises PropertyChanged with that property's name, so a bound
' view or caller sees every assignment, including ones made while deserializing. Value-type
' elements are written only when their companion Specified flag is True. Element order comes from
' the Order values, and derived location types nest under the abstract NetworkLocation, which the
' serializer learns about through XmlInclude.
Namespace BRARIVONorwayService
    
    ''' <summary>
    ''' Groups the coded altitude accuracy, its coded error and an extension element. All three are
    ''' reference types, so any that stays Nothing is left out of the XML rather than written empty.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace] :="http://datex2.eu/schema/3/locationReferencing")>  _
    Public Class AltitudeConfidence
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Holds a wrapper object, not a bare enum, so the coded value can carry an extended-value
        ''' attribute alongside the enum text.
        ''' </summary>
        Private altitudeAccuracyCodedValueField As _AltitudeAccuracyEnum
        
        Private altitudeAccuracyCodedErrorField As _PositionConfidenceCodedErrorEnum
        
        Private _altitudeConfidenceExtensionField As _ExtensionType
        
        ''' <summary>
        ''' XmlSerializer writes and expects child elements in ascending Order. Within a class,
        ''' either every element member sets Order or none may, so a new element property added here
        ''' needs its own Order value.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property altitudeAccuracyCodedValue() As _AltitudeAccuracyEnum
            Get
                Return Me.altitudeAccuracyCodedValueField
            End Get
            Set
                Me.altitudeAccuracyCodedValueField = value
                ' The event fires after the field is updated, so a handler that reads the property
                ' back gets the new value. There is no equality check: assigning the same value
                ' again still raises the event.
                Me.RaisePropertyChanged("altitudeAccuracyCodedValue")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property altitudeAccuracyCodedError() As _PositionConfidenceCodedErrorEnum
            Get
                Return Me.altitudeAccuracyCodedErrorField
            End Get
            Set
                Me.altitudeAccuracyCodedErrorField = value
                Me.RaisePropertyChanged("altitudeAccuracyCodedError")
            End Set
        End Property
        
        ''' <summary>
        ''' The extension element comes last (Order 2), after the two coded elements.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property _altitudeConfidenceExtension() As _ExtensionType
            Get
                Return Me._altitudeConfidenceExtensionField
            End Get
            Set
                Me._altitudeConfidenceExtensionField = value
                Me.RaisePropertyChanged("_altitudeConfidenceExtension")
            End Set
        End Property
        
        ''' <summary>
        ''' Subscribers are notified from each setter of this class through RaisePropertyChanged.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Reads the backing delegate into a local first, so a handler removed on another
            ' thread between the test and the call cannot leave a null delegate to invoke.
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            ' With no subscribers the method does nothing, so plain serialization costs no more
            ' than a field store.
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' Wraps an AltitudeAccuracyEnum value so that one XML element carries the enum as its text
    ''' content and an optional _extendedValue attribute.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace] :="http://datex2.eu/schema/3/locationReferencing")>  _
    Public Class _AltitudeAccuracyEnum
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private _extendedValueField As String
        
        Private valueField As AltitudeAccuracyEnum
        
        ''' <summary>
        ''' Written as an XML attribute on the wrapper element. A Nothing string leaves the
        ''' attribute out.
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
        ''' XmlText places the enum value as the element's text. XmlSerializer converts it to and
        ''' from the member names of AltitudeAccuracyEnum, so text that matches no member makes
        ''' deserialization fail.
        ''' </summary>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As AltitudeAccuracyEnum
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
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' Has the same wrapper shape as _AltitudeAccuracyEnum, for PositionConfidenceCodedErrorEnum.
    ''' AltitudeConfidence uses it once, and PositionConfidenceEllipse uses it for both axis
    ''' lengths.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace] :="http://datex2.eu/schema/3/locationReferencing")>  _
    Public Class _PositionConfidenceCodedErrorEnum
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private _extendedValueField As String
        
        Private valueField As PositionConfidenceCodedErrorEnum
        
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
        
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As PositionConfidenceCodedErrorEnum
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
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' Carries three optional Single accuracy percentiles plus an extension. Each percentile is
    ''' paired with a Specified flag, because a Single cannot be Nothing and the flag is the only
    ''' way to tell an absent element from a zero value.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace] :="http://datex2.eu/schema/3/locationReferencing")>  _
    Public Class PositionAccuracy
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private accuracyPercentile50Field As Single
        
        ''' <summary>
        ''' Read by XmlSerializer to decide whether accuracyPercentile50 is written. When it reads
        ''' XML, the serializer sets this flag to True if the element was present.
        ''' </summary>
        Private accuracyPercentile50FieldSpecified As Boolean
        
        Private accuracyPercentile75Field As Single
        
        Private accuracyPercentile75FieldSpecified As Boolean
        
        Private accuracyPercentile95Field As Single
        
        Private accuracyPercentile95FieldSpecified As Boolean
        
        Private _positionAccuracyExtensionField As _ExtensionType
        
        ''' <summary>
        ''' For example, if only accuracyPercentile50 = 12.5 is assigned, Specified stays False and
        ''' the element is omitted. Setting accuracyPercentile50Specified = True as well writes
        ''' 12.5. Assigning the value does not set the flag.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property accuracyPercentile50() As Single
            Get
                Return Me.accuracyPercentile50Field
            End Get
            Set
                Me.accuracyPercentile50Field = value
                Me.RaisePropertyChanged("accuracyPercentile50")
            End Set
        End Property
        
        ''' <summary>
        ''' XmlIgnore keeps the flag itself out of the XML. The serializer links it to
        ''' accuracyPercentile50 purely by the "Specified" name suffix, so renaming either member
        ''' breaks that link.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property accuracyPercentile50Specified() As Boolean
            Get
                Return Me.accuracyPercentile50FieldSpecified
            End Get
            Set
                Me.accuracyPercentile50FieldSpecified = value
                Me.RaisePropertyChanged("accuracyPercentile50Specified")
            End Set
        End Property
        
        ''' <summary>
        ''' Same value-plus-flag arrangement as the 50th percentile, written second.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property accuracyPercentile75() As Single
            Get
                Return Me.accuracyPercentile75Field
            End Get
            Set
                Me.accuracyPercentile75Field = value
                Me.RaisePropertyChanged("accuracyPercentile75")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property accuracyPercentile75Specified() As Boolean
            Get
                Return Me.accuracyPercentile75FieldSpecified
            End Get
            Set
                Me.accuracyPercentile75FieldSpecified = value
                Me.RaisePropertyChanged("accuracyPercentile75Specified")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property accuracyPercentile95() As Single
            Get
                Return Me.accuracyPercentile95Field
            End Get
            Set
                Me.accuracyPercentile95Field = value
                Me.RaisePropertyChanged("accuracyPercentile95")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property accuracyPercentile95Specified() As Boolean
            Get
                Return Me.accuracyPercentile95FieldSpecified
            End Get
            Set
                Me.accuracyPercentile95FieldSpecified = value
                Me.RaisePropertyChanged("accuracyPercentile95Specified")
            End Set
        End Property
        
        ''' <summary>
        ''' The extension is Order 3, so it follows whichever of the three percentiles are flagged
        ''' as specified.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property _positionAccuracyExtension() As _ExtensionType
            Get
                Return Me._positionAccuracyExtensionField
            End Get
            Set
                Me._positionAccuracyExtensionField = value
                Me.RaisePropertyChanged("_positionAccuracyExtension")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' Describes a confidence ellipse through its axis lengths, their coded errors, the major axis
    ''' orientation and an orientation error flag. The three value-type members each have a
    ''' Specified companion, and the coded errors and extension are reference types that are omitted
    ''' when Nothing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace] :="http://datex2.eu/schema/3/locationReferencing")>  _
    Public Class PositionConfidenceEllipse
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private semiMajorAxisLengthField As Single
        
        ''' <summary>
        ''' Must be True for semiMajorAxisLength to be serialized. A length of 0 with the flag False
        ''' produces no element at all.
        ''' </summary>
        Private semiMajorAxisLengthFieldSpecified As Boolean
        
        ''' <summary>
        ''' Shares the _PositionConfidenceCodedErrorEnum wrapper with the minor axis and with
        ''' AltitudeConfidence, so the coded error text and extended-value attribute behave alike in
        ''' all three places.
        ''' </summary>
        Private semiMajorAxisLengthCodedErrorField As _PositionConfidenceCodedErrorEnum
        
        Private semiMinorAxisLengthField As Single
        
        Private semiMinorAxisLengthFieldSpecified As Boolean
        
        Private semiMinorAxisLengthCodedErrorField As _PositionConfidenceCodedErrorEnum
        
        ''' <summary>
        ''' Kept as String rather than a numeric type, so it has no Specified flag: Nothing means
        ''' the element is absent.
        ''' </summary>
        Private semiMajorAxisOrientationField As String
        
        Private semiMajorAxisOrientationErrorField As Boolean
        
        Private semiMajorAxisOrientationErrorFieldSpecified As Boolean
        
        Private _positionConfidenceEllipseExtensionField As _ExtensionType
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property semiMajorAxisLength() As Single
            Get
                Return Me.semiMajorAxisLengthField
            End Get
            Set
                Me.semiMajorAxisLengthField = value
                Me.RaisePropertyChanged("semiMajorAxisLength")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property semiMajorAxisLengthSpecified() As Boolean
            Get
                Return Me.semiMajorAxisLengthFieldSpecified
            End Get
            Set
                Me.semiMajorAxisLengthFieldSpecified = value
                Me.RaisePropertyChanged("semiMajorAxisLengthSpecified")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property semiMajorAxisLengthCodedError() As _PositionConfidenceCodedErrorEnum
            Get
                Return Me.semiMajorAxisLengthCodedErrorField
            End Get
            Set
                Me.semiMajorAxisLengthCodedErrorField = value
                Me.RaisePropertyChanged("semiMajorAxisLengthCodedError")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property semiMinorAxisLength() As Single
            Get
                Return Me.semiMinorAxisLengthField
            End Get
            Set
                Me.semiMinorAxisLengthField = value
                Me.RaisePropertyChanged("semiMinorAxisLength")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property semiMinorAxisLengthSpecified() As Boolean
            Get
                Return Me.semiMinorAxisLengthFieldSpecified
            End Get
            Set
                Me.semiMinorAxisLengthFieldSpecified = value
                Me.RaisePropertyChanged("semiMinorAxisLengthSpecified")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property semiMinorAxisLengthCodedError() As _PositionConfidenceCodedErrorEnum
            Get
                Return Me.semiMinorAxisLengthCodedErrorField
            End Get
            Set
                Me.semiMinorAxisLengthCodedErrorField = value
                Me.RaisePropertyChanged("semiMinorAxisLengthCodedError")
            End Set
        End Property
        
        ''' <summary>
        ''' DataType nonNegativeInteger only labels the schema type. The setter accepts any string
        ''' unchanged, so a value such as "-5" is stored and raises the event like any other.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=4)>  _
        Public Property semiMajorAxisOrientation() As String
            Get
                Return Me.semiMajorAxisOrientationField
            End Get
            Set
                Me.semiMajorAxisOrientationField = value
                Me.RaisePropertyChanged("semiMajorAxisOrientation")
            End Set
        End Property
        
        ''' <summary>
        ''' A Boolean cannot be Nothing, so semiMajorAxisOrientationErrorSpecified decides between
        ''' writing False and writing nothing. Leaving the flag False omits the element even when
        ''' this property is True.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=5)>  _
        Public Property semiMajorAxisOrientationError() As Boolean
            Get
                Return Me.semiMajorAxisOrientationErrorField
            End Get
            Set
                Me.semiMajorAxisOrientationErrorField = value
                Me.RaisePropertyChanged("semiMajorAxisOrientationError")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property semiMajorAxisOrientationErrorSpecified() As Boolean
            Get
                Return Me.semiMajorAxisOrientationErrorFieldSpecified
            End Get
            Set
                Me.semiMajorAxisOrientationErrorFieldSpecified = value
                Me.RaisePropertyChanged("semiMajorAxisOrientationErrorSpecified")
            End Set
        End Property
        
        ''' <summary>
        ''' The extension is last at Order 6, after the orientation error.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=6)>  _
        Public Property _positionConfidenceEllipseExtension() As _ExtensionType
            Get
                Return Me._positionConfidenceEllipseExtensionField
            End Get
            Set
                Me._positionConfidenceEllipseExtensionField = value
                Me.RaisePropertyChanged("_positionConfidenceEllipseExtension")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    ''' <summary>
    ''' Points to a location through a versioned predefined-location reference instead of describing
    ''' it inline. It inherits from Location and adds two elements, which the serializer writes
    ''' after any elements Location defines.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace] :="http://datex2.eu/schema/3/locationReferencing")>  _
    Public Class LocationByReference
        Inherits Location
        
        Private predefinedLocationReferenceField As _PredefinedLocationVersionedReference
        
        Private _locationByReferenceExtensionField As _ExtensionType
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property predefinedLocationReference() As _PredefinedLocationVersionedReference
            Get
                Return Me.predefinedLocationReferenceField
            End Get
            Set
                Me.predefinedLocationReferenceField = value
                ' Declares no event of its own. It relies on the RaisePropertyChanged that
                ' Location provides, so notifications go through the base class's PropertyChanged.
                Me.RaisePropertyChanged("predefinedLocationReference")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property _locationByReferenceExtension() As _ExtensionType
            Get
                Return Me._locationByReferenceExtensionField
            End Get
            Set
                Me._locationByReferenceExtensionField = value
                Me.RaisePropertyChanged("_locationByReferenceExtension")
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Abstract base for locations on a road network. The XmlInclude entries let XmlSerializer
    ''' handle LinearLocation, SingleRoadLinearLocation and PointLocation wherever a NetworkLocation
    ''' or Location is expected, marking the concrete type with xsi:type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace] :="http://datex2.eu/schema/3/locationReferencing"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(LinearLocation)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(SingleRoadLinearLocation)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(PointLocation))>  _
    Public MustInherit Class NetworkLocation
        Inherits Location
        
        ''' <summary>
        ''' Optional. When Nothing, no supplementaryPositionalDescription element is written.
        ''' </summary>
        Private supplementaryPositionalDescriptionField As SupplementaryPositionalDescription
        
        Private destinationField As Destination
        
        Private _networkLocationExtensionField As _ExtensionType
        
        ''' <summary>
        ''' These Order values count within this class only. Base-class elements come first, and
        ''' subclass elements follow these three.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property supplementaryPositionalDescription() As SupplementaryPositionalDescription
            Get
                Return Me.supplementaryPositionalDescriptionField
            End Get
            Set
                Me.supplementaryPositionalDescriptionField = value
                Me.RaisePropertyChanged("supplementaryPositionalDescription")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property destination() As Destination
            Get
                Return Me.destinationField
            End Get
            Set
                Me.destinationField = value
                Me.RaisePropertyChanged("destination")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property _networkLocationExtension() As _ExtensionType
            Get
                Return Me._networkLocationExtensionField
            End Get
            Set
                Me._networkLocationExtensionField = value
                Me.RaisePropertyChanged("_networkLocationExtension")
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Adds optional descriptive detail to a network location: direction purpose, geographic and
    ''' infrastructure descriptors, affected length, text description, carriageway position, ramp
    ''' number, carriageway and road arrays, a named area and a precision attribute. Reference-typed
    ''' members are omitted when Nothing, while lengthAffected depends on its Specified flag.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace] :="http://datex2.eu/schema/3/locationReferencing")>  _
    Public Class SupplementaryPositionalDescription
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private directionPurposeField As _DirectionPurposeEnum
        
        Private geographicDescriptorField As _GeographicCharacteristicEnum
        
        Private infrastructureDescriptorField As _InfrastructureDescriptorEnum
        
        ''' <summary>
        ''' Single value paired with lengthAffectedSpecified. Without the flag, a length of 0 could
        ''' not be told apart from no length at all.
        ''' </summary>
        Private lengthAffectedField As Single
        
        Private lengthAffectedFieldSpecified As Boolean
        
        Private locationDescriptionField As MultilingualString
        
        Private positionOnCarriagewayField As _RelativePositionOnCarriagewayEnum
        
        ''' <summary>
        ''' Stored as a string, and the setter does not check that the text is a non-negative
        ''' integer.
        ''' </summary>
        Private sequentialRampNumberField As String
        
        ''' <summary>
        ''' Array fields are exposed directly. Replacing an element inside the array raises no
        ''' PropertyChanged, and only assigning a new array does.
        ''' </summary>
        Private carriagewayField() As Carriageway
        
        Private namedAreaField As NamedArea1
        
        Private roadInformationField() As RoadInformation
        
        Private _supplementaryPositionalDescriptionExtensionField As _ExtensionType
        
        Private locationPrecisionField As String
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property directionPurpose() As _DirectionPurposeEnum
            Get
                Return Me.directionPurposeField
            End Get
            Set
                Me.directionPurposeField = value
                Me.RaisePropertyChanged("directionPurpose")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property geographicDescriptor() As _GeographicCharacteristicEnum
            Get
                Return Me.geographicDescriptorField
            End Get
            Set
                Me.geographicDescriptorField = value
                Me.RaisePropertyChanged("geographicDescriptor")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property infrastructureDescriptor() As _InfrastructureDescriptorEnum
            Get
                Return Me.infrastructureDescriptorField
            End Get
            Set
                Me.infrastructureDescriptorField = value
                Me.RaisePropertyChanged("infrastructureDescriptor")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property lengthAffected() As Single
            Get
                Return Me.lengthAffectedField
            End Get
            Set
                Me.lengthAffectedField = value
                Me.RaisePropertyChanged("lengthAffected")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property lengthAffectedSpecified() As Boolean
            Get
                Return Me.lengthAffectedFieldSpecified
            End Get
            Set
                Me.lengthAffectedFieldSpecified = value
                Me.RaisePropertyChanged("lengthAffectedSpecified")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property locationDescription() As MultilingualString
            Get
                Return Me.locationDescriptionField
            End Get
            Set
                Me.locationDescriptionField = value
                Me.RaisePropertyChanged("locationDescription")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=5)>  _
        Public Property positionOnCarriageway() As _RelativePositionOnCarriagewayEnum
            Get
                Return Me.positionOnCarriagewayField
            End Get
            Set
                Me.positionOnCarriagewayField = value
                Me.RaisePropertyChanged("positionOnCarriageway")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=6)>  _
        Public Property sequentialRampNumber() As String
            Get
                Return Me.sequentialRampNumberField
            End Get
            Set
                Me.sequentialRampNumberField = value
                Me.RaisePropertyChanged("sequentialRampNumber")
            End Set
        End Property
        
        ''' <summary>
        ''' Naming the element on an array property writes each item as a repeated sibling
        ''' carriageway element with no wrapper element. IsNullable lets a Nothing entry be written
        ''' as an empty element marked xsi:nil, while a Nothing array writes no elements.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("carriageway", IsNullable:=True, Order:=7)>  _
        Public Property carriageway() As Carriageway()
            Get
                Return Me.carriagewayField
            End Get
            Set
                Me.carriagewayField = value
                Me.RaisePropertyChanged("carriageway")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=8)>  _
        Public Property namedArea() As NamedArea1
            Get
                Return Me.namedAreaField
            End Get
            Set
                Me.namedAreaField = value
                Me.RaisePropertyChanged("namedArea")
            End Set
        End Property
        
        ''' <summary>
        ''' Repeated roadInformation elements follow the same array rules as carriageway, placed
        ''' after namedArea at Order 9.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("roadInformation", IsNullable:=True, Order:=9)>  _
        Public Property roadInformation() As RoadInformation()
            Get
                Return Me.roadInformationField
            End Get
            Set
                Me.roadInformationField = value
                Me.RaisePropertyChanged("roadInformation")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=10)>  _
        Public Property _supplementaryPositionalDescriptionExtension() As _ExtensionType
            Get
                Return Me._supplementaryPositionalDescriptionExtensionField
            End Get
            Set
                Me._supplementaryPositionalDescriptionExtensionField = value
                Me.RaisePropertyChanged("_supplementaryPositionalDescriptionExtension")
            End Set
        End Property
        
        ''' <summary>
        ''' Serialized as an XML attribute on this element rather than as a child, so it takes no
        ''' part in the Order sequence. When Nothing, the attribute is omitted.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute(DataType:="integer")>  _
        Public Property locationPrecision() As String
            Get
                Return Me.locationPrecisionField
            End Get
            Set
                Me.locationPrecisionField = value
                Me.RaisePropertyChanged("locationPrecision")
            End Set
        End Property
        
        ''' <summary>
        ''' This class defines its own event because, unlike the Location subclasses, it derives
        ''' directly from Object.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
End Namespace
