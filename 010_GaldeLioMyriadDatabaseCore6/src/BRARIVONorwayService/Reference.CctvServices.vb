' Defines serializable data classes for camera control data, video and still-image services,
' control responsibility, and two enum wrappers, all mapped to one XML namespace through
' XmlSerializer attributes. Each class keeps its values in private fields behind public
' properties, and every setter stores the new value and then raises PropertyChanged with the
' property's name. The classes refer to each other only by holding references, for example
' CctvStillImageService holds a _CctvStillImageFormatEnum. No setter validates, converts or copies
' its input, and no constructors are declared. Element order in the XML comes from the Order
' arguments, not from where the properties sit in the source.
Option Strict On
Option Explicit On


Namespace BRARIVONorwayService
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/cctvExtension")>  _
    Partial Public Class CctvCameraControlData
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Holds a camera's true-north position, its presets, its control limits and an extension
        ''' object, written as XML elements in that order (Order 0 to 3). Every field starts as
        ''' Nothing until a caller or the deserializer assigns it.
        ''' </summary>
        Private cctvCameraTrueNorthPositionField As CctvCameraTrueNorthPosition
        
        ''' <summary>
        ''' Array of presets; because the attribute names the element, each entry is written as its
        ''' own repeated element with no wrapping element around them.
        ''' </summary>
        Private availablePresetsForCctvCameraField() As CctvCameraPresets
        
        Private cctvCameraControlLimitsField As CctvCameraControlLimits
        
        ''' <summary>
        ''' The extension field is declared last and sequenced last (Order 3), so extension content
        ''' follows every standard element in the output.
        ''' </summary>
        Private _cctvCameraControlDataExtensionField As _ExtensionType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property cctvCameraTrueNorthPosition() As CctvCameraTrueNorthPosition
            Get
                Return Me.cctvCameraTrueNorthPositionField
            End Get
            Set
                ' The field is stored before the event fires, so a handler that reads the property
                ' back inside its PropertyChanged callback already sees the new value.
                Me.cctvCameraTrueNorthPositionField = value
                ' No equality check is made, so assigning the same reference again still raises
                ' PropertyChanged.
                Me.RaisePropertyChanged("cctvCameraTrueNorthPosition")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("availablePresetsForCctvCamera", IsNullable:=true, Order:=1)>  _
        Public Property availablePresetsForCctvCamera() As CctvCameraPresets()
            Get
                ' The stored array itself is returned, not a copy, so code that writes into its
                ' elements changes this object without going through the setter.
                Return Me.availablePresetsForCctvCameraField
            End Get
            Set
                Me.availablePresetsForCctvCameraField = value
                ' The event fires only when the whole array is replaced; editing one element of
                ' the existing array raises nothing.
                Me.RaisePropertyChanged("availablePresetsForCctvCamera")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property cctvCameraControlLimits() As CctvCameraControlLimits
            Get
                Return Me.cctvCameraControlLimitsField
            End Get
            Set
                Me.cctvCameraControlLimitsField = value
                ' The literal must match the property name exactly, because listeners filter on
                ' this string; renaming the property without changing the literal leaves them
                ' waiting for a name that is never sent.
                Me.RaisePropertyChanged("cctvCameraControlLimits")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property _cctvCameraControlDataExtension() As _ExtensionType
            Get
                Return Me._cctvCameraControlDataExtensionField
            End Get
            Set
                Me._cctvCameraControlDataExtensionField = value
                ' Extension properties follow the same store-then-notify pattern as the rest of
                ' the class.
                Me.RaisePropertyChanged("_cctvCameraControlDataExtension")
            End Set
        End Property
        
        ''' <summary>
        ''' PropertyChanged is the only member of INotifyPropertyChanged, and every setter in this
        ''' class reports through it.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Protected, so a derived class can report its own property names through the same event.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' With no subscribers, RaiseEvent does nothing in VB, so setters are harmless on
            ' objects no one observes; each call builds new event args with Me as sender.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/cctvExtension")>  _
    Partial Public Class CctvVideoService
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Describes one video stream: a service level number and name, encoding, resolution, frame
        ''' rate, bit rate, zoom blanking level, and URLs for the video, orientation images and a
        ''' thumbnail, in Order 0 through 10.
        ''' </summary>
        Private cctvVideoServiceLevelField As String
        
        ''' <summary>
        ''' A MultilingualString reference that travels as its own child element; its contents are
        ''' defined by that type, not here.
        ''' </summary>
        Private cctvVideoServiceLevelNameField As MultilingualString
        
        ''' <summary>
        ''' Encoding standard and resolution carry no DataType, so whatever text is assigned is
        ''' written unchanged.
        ''' </summary>
        Private cctvVideoEncodingStandardField As String
        
        Private cctvVideoResolutionField As String
        
        ''' <summary>
        ''' Frame rate is numeric in XML terms (nonNegativeInteger) but held as a String, for
        ''' example "25"; the setter accepts any text, so callers must supply digits themselves.
        ''' </summary>
        Private cctvVideoFrameRateField As String
        
        ''' <summary>
        ''' Bit rate uses the same string-for-nonNegativeInteger mapping, so a value like "4000000"
        ''' never passes through a numeric type that could overflow.
        ''' </summary>
        Private cctvVideoBitRateField As String
        
        Private cctvVideoZoomBlankingLevelField As String
        
        ''' <summary>
        ''' A single link for the stream itself, unlike orientationImageUrl, which can repeat.
        ''' </summary>
        Private videoUrlField As UrlLink
        
        ''' <summary>
        ''' Zero or more orientation image links; a Nothing array writes no elements, while a
        ''' Nothing entry inside the array is written as a nil element because IsNullable is true.
        ''' </summary>
        Private orientationImageUrlField() As UrlLink
        
        Private thumbnailImageUrlField As UrlLink
        
        ''' <summary>
        ''' Extension data is sequenced at Order 10, after all standard elements.
        ''' </summary>
        Private _cctvVideoServiceExtensionField As _ExtensionType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=0)>  _
        Public Property cctvVideoServiceLevel() As String
            Get
                ' Getters return the stored string reference directly.
                Return Me.cctvVideoServiceLevelField
            End Get
            Set
                Me.cctvVideoServiceLevelField = value
                Me.RaisePropertyChanged("cctvVideoServiceLevel")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property cctvVideoServiceLevelName() As MultilingualString
            Get
                Return Me.cctvVideoServiceLevelNameField
            End Get
            Set
                Me.cctvVideoServiceLevelNameField = value
                Me.RaisePropertyChanged("cctvVideoServiceLevelName")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property cctvVideoEncodingStandard() As String
            Get
                Return Me.cctvVideoEncodingStandardField
            End Get
            Set
                Me.cctvVideoEncodingStandardField = value
                Me.RaisePropertyChanged("cctvVideoEncodingStandard")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property cctvVideoResolution() As String
            Get
                Return Me.cctvVideoResolutionField
            End Get
            Set
                Me.cctvVideoResolutionField = value
                Me.RaisePropertyChanged("cctvVideoResolution")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=4)>  _
        Public Property cctvVideoFrameRate() As String
            Get
                Return Me.cctvVideoFrameRateField
            End Get
            Set
                ' Assigning Nothing clears the value; XmlSerializer then leaves the element out
                ' instead of writing an empty one.
                Me.cctvVideoFrameRateField = value
                Me.RaisePropertyChanged("cctvVideoFrameRate")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=5)>  _
        Public Property cctvVideoBitRate() As String
            Get
                Return Me.cctvVideoBitRateField
            End Get
            Set
                Me.cctvVideoBitRateField = value
                Me.RaisePropertyChanged("cctvVideoBitRate")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=6)>  _
        Public Property cctvVideoZoomBlankingLevel() As String
            Get
                Return Me.cctvVideoZoomBlankingLevelField
            End Get
            Set
                Me.cctvVideoZoomBlankingLevelField = value
                ' Each setter raises its own name, so a listener that watches only
                ' cctvVideoZoomBlankingLevel ignores every other change.
                Me.RaisePropertyChanged("cctvVideoZoomBlankingLevel")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=7)>  _
        Public Property videoUrl() As UrlLink
            Get
                Return Me.videoUrlField
            End Get
            Set
                Me.videoUrlField = value
                Me.RaisePropertyChanged("videoUrl")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("orientationImageUrl", IsNullable:=true, Order:=8)>  _
        Public Property orientationImageUrl() As UrlLink()
            Get
                ' Returns the live array, so changes to its entries are not reported through
                ' PropertyChanged.
                Return Me.orientationImageUrlField
            End Get
            Set
                Me.orientationImageUrlField = value
                Me.RaisePropertyChanged("orientationImageUrl")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=9)>  _
        Public Property thumbnailImageUrl() As UrlLink
            Get
                ' Thumbnail link sits at Order 9, between the orientation images and the
                ' extension.
                Return Me.thumbnailImageUrlField
            End Get
            Set
                Me.thumbnailImageUrlField = value
                Me.RaisePropertyChanged("thumbnailImageUrl")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=10)>  _
        Public Property _cctvVideoServiceExtension() As _ExtensionType
            Get
                Return Me._cctvVideoServiceExtensionField
            End Get
            Set
                Me._cctvVideoServiceExtensionField = value
                ' Adding another element property to this class needs an Order value too, since
                ' XmlSerializer rejects a type where only some members are sequenced.
                Me.RaisePropertyChanged("_cctvVideoServiceExtension")
            End Set
        End Property
        
        ''' <summary>
        ''' The class declares its own event, so listeners must subscribe to each instance
        ''' separately.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' The event is raised synchronously, so a slow handler delays the setter that
            ' triggered it.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/cctvExtension")>  _
    Partial Public Class _CctvStillImageFormatEnum
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Pairs an enum value, written as the element's text, with a string written as an XML
        ''' attribute named _extendedValue on the same element.
        ''' </summary>
        Private _extendedValueField As String
        
        ''' <summary>
        ''' The enum field is a value type, so Value is never Nothing and a new instance already has
        ''' a value before anything is assigned.
        ''' </summary>
        Private valueField As CctvStillImageFormatEnum
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property _extendedValue() As String
            Get
                ' While the attribute string is Nothing, XmlSerializer writes no _extendedValue
                ' attribute at all.
                Return Me._extendedValueField
            End Get
            Set
                Me._extendedValueField = value
                Me.RaisePropertyChanged("_extendedValue")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As CctvStillImageFormatEnum
            Get
                ' XmlText makes the enum become the element's content, so the text on the wire has
                ' to name a member of CctvStillImageFormatEnum for it to be read back.
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
                ' Raised as "Value", the name of the property, not of the backing field.
                Me.RaisePropertyChanged("Value")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Same notification path as the other classes; each wrapper instance reports on its
            ' own.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/cctvExtension")>  _
    Partial Public Class CctvStillImageService
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Describes a still-image service with the same layout as CctvVideoService, except the
        ''' stream fields become format, width, height and update frequency, and the main link is
        ''' stillImageUrl.
        ''' </summary>
        Private cctvStillImageServiceLevelField As String
        
        Private cctvStillImageServiceLevelNameField As MultilingualString
        
        ''' <summary>
        ''' The format is held through the wrapper class, not the bare enum, so the element can also
        ''' carry the _extendedValue attribute; while this is Nothing, no format element is written.
        ''' </summary>
        Private cctvStillImageFormatField As _CctvStillImageFormatEnum
        
        ''' <summary>
        ''' Width and height are separate nonNegativeInteger strings, for example "640" and "480";
        ''' nothing here ties one to the other.
        ''' </summary>
        Private cctvStillImageWidthField As String
        
        Private cctvStillImageHeightField As String
        
        Private cctvStillImageZoomBlankingLevelField As String
        
        ''' <summary>
        ''' Update frequency is another digits-only string in XML terms, and the setter does not
        ''' check it.
        ''' </summary>
        Private cctvStillImageUpdateFrequencyField As String
        
        ''' <summary>
        ''' Main image link at Order 7, the same position videoUrl has in the video service.
        ''' </summary>
        Private stillImageUrlField As UrlLink
        
        ''' <summary>
        ''' Uses the same element name, nullability and Order 8 as the video service's orientation
        ''' images, so both services lay out these links the same way.
        ''' </summary>
        Private orientationImageUrlField() As UrlLink
        
        Private thumbnailImageUrlField As UrlLink
        
        Private _cctvStillImageServiceExtensionField As _ExtensionType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=0)>  _
        Public Property cctvStillImageServiceLevel() As String
            Get
                Return Me.cctvStillImageServiceLevelField
            End Get
            Set
                Me.cctvStillImageServiceLevelField = value
                Me.RaisePropertyChanged("cctvStillImageServiceLevel")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property cctvStillImageServiceLevelName() As MultilingualString
            Get
                Return Me.cctvStillImageServiceLevelNameField
            End Get
            Set
                Me.cctvStillImageServiceLevelNameField = value
                Me.RaisePropertyChanged("cctvStillImageServiceLevelName")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property cctvStillImageFormat() As _CctvStillImageFormatEnum
            Get
                ' Returns the shared wrapper instance, so setting its Value or _extendedValue
                ' changes this service's format without raising this class's PropertyChanged.
                Return Me.cctvStillImageFormatField
            End Get
            Set
                ' Replacing the wrapper raises "cctvStillImageFormat"; changes inside the wrapper
                ' are raised only on the wrapper's own event.
                Me.cctvStillImageFormatField = value
                Me.RaisePropertyChanged("cctvStillImageFormat")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=3)>  _
        Public Property cctvStillImageWidth() As String
            Get
                Return Me.cctvStillImageWidthField
            End Get
            Set
                Me.cctvStillImageWidthField = value
                Me.RaisePropertyChanged("cctvStillImageWidth")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=4)>  _
        Public Property cctvStillImageHeight() As String
            Get
                Return Me.cctvStillImageHeightField
            End Get
            Set
                Me.cctvStillImageHeightField = value
                Me.RaisePropertyChanged("cctvStillImageHeight")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=5)>  _
        Public Property cctvStillImageZoomBlankingLevel() As String
            Get
                Return Me.cctvStillImageZoomBlankingLevelField
            End Get
            Set
                Me.cctvStillImageZoomBlankingLevelField = value
                Me.RaisePropertyChanged("cctvStillImageZoomBlankingLevel")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=6)>  _
        Public Property cctvStillImageUpdateFrequency() As String
            Get
                Return Me.cctvStillImageUpdateFrequencyField
            End Get
            Set
                ' Store-then-notify as elsewhere; no check that the string holds digits.
                Me.cctvStillImageUpdateFrequencyField = value
                Me.RaisePropertyChanged("cctvStillImageUpdateFrequency")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=7)>  _
        Public Property stillImageUrl() As UrlLink
            Get
                Return Me.stillImageUrlField
            End Get
            Set
                Me.stillImageUrlField = value
                Me.RaisePropertyChanged("stillImageUrl")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("orientationImageUrl", IsNullable:=true, Order:=8)>  _
        Public Property orientationImageUrl() As UrlLink()
            Get
                Return Me.orientationImageUrlField
            End Get
            Set
                Me.orientationImageUrlField = value
                ' The event fires only on whole-array replacement.
                Me.RaisePropertyChanged("orientationImageUrl")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=9)>  _
        Public Property thumbnailImageUrl() As UrlLink
            Get
                Return Me.thumbnailImageUrlField
            End Get
            Set
                Me.thumbnailImageUrlField = value
                Me.RaisePropertyChanged("thumbnailImageUrl")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=10)>  _
        Public Property _cctvStillImageServiceExtension() As _ExtensionType
            Get
                Return Me._cctvStillImageServiceExtensionField
            End Get
            Set
                Me._cctvStillImageServiceExtensionField = value
                ' Extension content comes last, at Order 10.
                Me.RaisePropertyChanged("_cctvStillImageServiceExtension")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Synchronous raise, with Me as sender and the property name as the argument.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/cctvExtension")>  _
    Partial Public Class PrimaryConrolResponsibility
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Holds three name-and-identifier pairs, for a camera base station, a control centre and a
        ''' work group, each name being a MultilingualString followed by its identifier at the next
        ''' Order.
        ''' </summary>
        Private cameraBaseStationNameField As MultilingualString
        
        ''' <summary>
        ''' No DataType is given, so the base station identifier is free text.
        ''' </summary>
        Private cameraBaseStationIdentificationField As String
        
        Private controlCentreNameField As MultilingualString
        
        ''' <summary>
        ''' The control centre identifier is declared as an XML integer held in a String, so text
        ''' such as "-3" is valid in the schema, unlike the nonNegativeInteger fields elsewhere.
        ''' </summary>
        Private controlCentreIdentificationField As String
        
        Private workGroupNameField As MultilingualString
        
        ''' <summary>
        ''' Free-text identifier like the base station one; only the control centre identifier is
        ''' typed as numeric.
        ''' </summary>
        Private workGroupIdentificationField As String
        
        Private _primaryConrolResponsibilityExtensionField As _ExtensionType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property cameraBaseStationName() As MultilingualString
            Get
                Return Me.cameraBaseStationNameField
            End Get
            Set
                Me.cameraBaseStationNameField = value
                Me.RaisePropertyChanged("cameraBaseStationName")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property cameraBaseStationIdentification() As String
            Get
                Return Me.cameraBaseStationIdentificationField
            End Get
            Set
                Me.cameraBaseStationIdentificationField = value
                Me.RaisePropertyChanged("cameraBaseStationIdentification")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property controlCentreName() As MultilingualString
            Get
                Return Me.controlCentreNameField
            End Get
            Set
                Me.controlCentreNameField = value
                Me.RaisePropertyChanged("controlCentreName")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="integer", Order:=3)>  _
        Public Property controlCentreIdentification() As String
            Get
                ' The getter hands back the string exactly as stored, with no parsing.
                Return Me.controlCentreIdentificationField
            End Get
            Set
                ' Digits are not checked here; a non-numeric string stays in memory until
                ' something else rejects it.
                Me.controlCentreIdentificationField = value
                Me.RaisePropertyChanged("controlCentreIdentification")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property workGroupName() As MultilingualString
            Get
                Return Me.workGroupNameField
            End Get
            Set
                Me.workGroupNameField = value
                Me.RaisePropertyChanged("workGroupName")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=5)>  _
        Public Property workGroupIdentification() As String
            Get
                ' Returns the stored work group identifier unchanged.
                Return Me.workGroupIdentificationField
            End Get
            Set
                Me.workGroupIdentificationField = value
                Me.RaisePropertyChanged("workGroupIdentification")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=6)>  _
        Public Property _primaryConrolResponsibilityExtension() As _ExtensionType
            Get
                Return Me._primaryConrolResponsibilityExtensionField
            End Get
            Set
                Me._primaryConrolResponsibilityExtensionField = value
                ' Extension is sequenced at Order 6, after the three name and identifier pairs.
                Me.RaisePropertyChanged("_primaryConrolResponsibilityExtension")
            End Set
        End Property
        
        ''' <summary>
        ''' Instance-level event, raised by each of the seven setters above.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Passes Me as sender so one handler can serve several objects.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/cctvExtension")>  _
    Partial Public Class _CctvCameraTypeEnum
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Same shape as _CctvStillImageFormatEnum, but the element text is a CctvCameraTypeEnum
        ''' value.
        ''' </summary>
        Private _extendedValueField As String
        
        Private valueField As CctvCameraTypeEnum
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property _extendedValue() As String
            Get
                ' Returns Nothing when no extended value was set, and the attribute is then left
                ' out of the XML.
                Return Me._extendedValueField
            End Get
            Set
                ' Stored and reported under "_extendedValue", leading underscore included.
                Me._extendedValueField = value
                Me.RaisePropertyChanged("_extendedValue")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As CctvCameraTypeEnum
            Get
                ' Always returns an enum value, since the field cannot be Nothing.
                Return Me.valueField
            End Get
            Set
                ' Each assignment raises "Value", even when the new enum value equals the old one.
                Me.valueField = value
                Me.RaisePropertyChanged("Value")
            End Set
        End Property
        
        ''' <summary>
        ''' Listeners attach per wrapper instance, not to the class holding it.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Same synchronous notification as the other classes.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
End Namespace
