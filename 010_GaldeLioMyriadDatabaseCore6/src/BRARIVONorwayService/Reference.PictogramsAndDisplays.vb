' Holds the pictograms and display-area settings of the vms XML namespace as plain data classes
' that XmlSerializer reads and writes, with each property mapped to a child element in the
' sequence fixed by its Order value. Pictogram and DisplayAreaSettings are abstract bases. Their
' XmlInclude lists let a derived instance be assigned wherever the base type is declared, and that
' instance is then written with an xsi:type marker. Every setter stores the new value and then
' raises PropertyChanged with its own property name, whether or not the value changed. Each
' optional Boolean element is paired with an XmlIgnore'd Specified flag, and that flag alone
' decides whether the element appears in the output.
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
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/vms")>  _
    Partial Public Class GddPictogramIdentification
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Reference-typed and not marked IsNullable, so the serializer writes no country element
        ''' at all while this is Nothing, and a document without the element leaves it Nothing after
        ''' reading.
        ''' </summary>
        Private countryField As String
        
        ''' <summary>
        ''' An enum with no Specified companion, so it is written on every serialization; a fresh
        ''' instance carries the enum's zero value until a caller sets it.
        ''' </summary>
        Private serviceCategoryField As _GddServiceCategoryEnum
        
        ''' <summary>
        ''' Mapped to the XML positiveInteger type but held as text, so the value passes through as
        ''' written and no .NET integer range limits it; code that needs a number must parse it
        ''' itself.
        ''' </summary>
        Private pictogramCategoryCodeField As String
        
        ''' <summary>
        ''' The element name comes from the property, leading underscore included, and Order 3 puts
        ''' any extension content after the three standard elements.
        ''' </summary>
        Private _gddPictogramIdentificationExtensionField As _ExtensionType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property country() As String
            Get
                Return Me.countryField
            End Get
            Set
                ' Stores the value before notifying, so a handler that reads country back sees the
                ' new value; there is no equality check, so assigning the current value still
                ' raises the event.
                Me.countryField = value
                Me.RaisePropertyChanged("country")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property serviceCategory() As _GddServiceCategoryEnum
            Get
                Return Me.serviceCategoryField
            End Get
            Set
                Me.serviceCategoryField = value
                Me.RaisePropertyChanged("serviceCategory")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="positiveInteger", Order:=2)>  _
        Public Property pictogramCategoryCode() As String
            Get
                Return Me.pictogramCategoryCodeField
            End Get
            Set
                Me.pictogramCategoryCodeField = value
                Me.RaisePropertyChanged("pictogramCategoryCode")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property _gddPictogramIdentificationExtension() As _ExtensionType
            Get
                Return Me._gddPictogramIdentificationExtensionField
            End Get
            Set
                Me._gddPictogramIdentificationExtensionField = value
                Me.RaisePropertyChanged("_gddPictogramIdentificationExtension")
            End Set
        End Property
        
        '''<remarks/>
        <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>  _
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        '''<remarks/>
        <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>  _
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' PropertyChangedEvent is the hidden backing delegate that Visual Basic creates for
            ' the event; copying it to a local means a handler removed on another thread between
            ' the test and the call cannot leave Nothing to invoke.
            Dim propertyChangedHandler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            ' With no subscribers the delegate is Nothing and the change passes silently; the
            ' setter has already stored the value either way.
            If (Not (propertyChangedHandler) Is Nothing) Then
                ' The sender is this instance and the argument carries the exact name string
                ' passed by the setter, for example "country", which data bindings compare by
                ' name, so renaming a property needs the matching literal changed too.
                propertyChangedHandler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/vms")>  _
    Partial Public Class GddStructure
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' First of three children at Order 0 to 2, so a GddStructure is written as identification,
        ''' then attributes, then extension; any child left as Nothing is omitted.
        ''' </summary>
        Private gddPictogramIdentificationField As GddPictogramIdentification
        
        Private gddPictogramAttributesField As GddPictogramAttributes
        
        Private _gddStructureExtensionField As _ExtensionType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property gddPictogramIdentification() As GddPictogramIdentification
            Get
                Return Me.gddPictogramIdentificationField
            End Get
            Set
                ' Only the reference is replaced; listeners on this GddStructure hear nothing
                ' about later edits inside the assigned identification object, which raises events
                ' on its own instance.
                Me.gddPictogramIdentificationField = value
                Me.RaisePropertyChanged("gddPictogramIdentification")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property gddPictogramAttributes() As GddPictogramAttributes
            Get
                Return Me.gddPictogramAttributesField
            End Get
            Set
                Me.gddPictogramAttributesField = value
                Me.RaisePropertyChanged("gddPictogramAttributes")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property _gddStructureExtension() As _ExtensionType
            Get
                Return Me._gddStructureExtensionField
            End Get
            Set
                Me._gddStructureExtensionField = value
                Me.RaisePropertyChanged("_gddStructureExtension")
            End Set
        End Property
        
        '''<remarks/>
        <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>  _
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        '''<remarks/>
        <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>  _
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Protected, so only this class and its subclasses or partial parts can raise the
            ' event; outside code triggers it only by assigning a property.
            Dim propertyChangedHandler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChangedHandler) Is Nothing) Then
                propertyChangedHandler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(RegularPictogram)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(CompositePictogram)),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/vms")>  _
    Partial Public MustInherit Class Pictogram
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Order 0 of the base sequence; when a RegularPictogram or CompositePictogram is written,
        ''' these eight base elements come first, followed by the subclass's own elements, whose
        ''' Order numbering starts again at 0.
        ''' </summary>
        Private customPictogramCodeField As String
        
        ''' <summary>
        ''' A nested MultilingualString object written as a child element; Nothing omits it.
        ''' </summary>
        Private additionalDescriptionField As MultilingualString
        
        ''' <summary>
        ''' Value half of an optional element: it is written only while pictogramFlashingSpecified
        ''' is True, and after reading it stays False if the element was absent.
        ''' </summary>
        Private pictogramFlashingField As Boolean
        
        ''' <summary>
        ''' Controls emission of pictogramFlashing. If pictogramFlashing is True while this flag is
        ''' still False, no element is written and a round trip returns False. When the serializer
        ''' reads the element, it sets this flag to True.
        ''' </summary>
        Private pictogramFlashingFieldSpecified As Boolean
        
        ''' <summary>
        ''' Same value-and-flag pairing as pictogramFlashing, written at Order 3 only while
        ''' pictogramInInverseColourSpecified is True.
        ''' </summary>
        Private pictogramInInverseColourField As Boolean
        
        Private pictogramInInverseColourFieldSpecified As Boolean
        
        ''' <summary>
        ''' Written at Order 4 only when viennaConventionCompliantSpecified is True; otherwise
        ''' readers cannot tell False from unset.
        ''' </summary>
        Private viennaConventionCompliantField As Boolean
        
        Private viennaConventionCompliantFieldSpecified As Boolean
        
        ''' <summary>
        ''' An enum without a Specified flag, so it is always written at Order 5, using the enum's
        ''' zero value if nothing was set.
        ''' </summary>
        Private pictogramInformationTypeField As _InformationTypeEnum
        
        ''' <summary>
        ''' Links this pictogram to a GddStructure, whose identification and attributes appear as
        ''' nested elements inside this one.
        ''' </summary>
        Private gddStructureField As GddStructure
        
        Private _pictogramExtensionField As _ExtensionType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property customPictogramCode() As String
            Get
                Return Me.customPictogramCodeField
            End Get
            Set
                Me.customPictogramCodeField = value
                Me.RaisePropertyChanged("customPictogramCode")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property additionalDescription() As MultilingualString
            Get
                Return Me.additionalDescriptionField
            End Get
            Set
                Me.additionalDescriptionField = value
                Me.RaisePropertyChanged("additionalDescription")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property pictogramFlashing() As Boolean
            Get
                Return Me.pictogramFlashingField
            End Get
            Set
                ' Does not touch pictogramFlashingSpecified; callers set both, and each assignment
                ' raises its own event, so two notifications follow in the order of assignment.
                Me.pictogramFlashingField = value
                Me.RaisePropertyChanged("pictogramFlashing")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property pictogramFlashingSpecified() As Boolean
            Get
                Return Me.pictogramFlashingFieldSpecified
            End Get
            Set
                Me.pictogramFlashingFieldSpecified = value
                Me.RaisePropertyChanged("pictogramFlashingSpecified")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property pictogramInInverseColour() As Boolean
            Get
                Return Me.pictogramInInverseColourField
            End Get
            Set
                Me.pictogramInInverseColourField = value
                Me.RaisePropertyChanged("pictogramInInverseColour")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property pictogramInInverseColourSpecified() As Boolean
            Get
                Return Me.pictogramInInverseColourFieldSpecified
            End Get
            Set
                Me.pictogramInInverseColourFieldSpecified = value
                Me.RaisePropertyChanged("pictogramInInverseColourSpecified")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property viennaConventionCompliant() As Boolean
            Get
                Return Me.viennaConventionCompliantField
            End Get
            Set
                Me.viennaConventionCompliantField = value
                Me.RaisePropertyChanged("viennaConventionCompliant")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property viennaConventionCompliantSpecified() As Boolean
            Get
                Return Me.viennaConventionCompliantFieldSpecified
            End Get
            Set
                Me.viennaConventionCompliantFieldSpecified = value
                Me.RaisePropertyChanged("viennaConventionCompliantSpecified")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=5)>  _
        Public Property pictogramInformationType() As _InformationTypeEnum
            Get
                Return Me.pictogramInformationTypeField
            End Get
            Set
                Me.pictogramInformationTypeField = value
                Me.RaisePropertyChanged("pictogramInformationType")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=6)>  _
        Public Property gddStructure() As GddStructure
            Get
                Return Me.gddStructureField
            End Get
            Set
                Me.gddStructureField = value
                Me.RaisePropertyChanged("gddStructure")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=7)>  _
        Public Property _pictogramExtension() As _ExtensionType
            Get
                Return Me._pictogramExtensionField
            End Get
            Set
                Me._pictogramExtensionField = value
                Me.RaisePropertyChanged("_pictogramExtension")
            End Set
        End Property
        
        '''<remarks/>
        <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>  _
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        '''<remarks/>
        <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>  _
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' RegularPictogram and CompositePictogram declare no event of their own and notify
            ' through this method, so one subscription on a Pictogram hears both base and subclass
            ' property changes.
            Dim propertyChangedHandler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChangedHandler) Is Nothing) Then
                propertyChangedHandler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/vms")>  _
    Partial Public Class RegularPictogram
        Inherits Pictogram
        
        ''' <summary>
        ''' Serialized flat: each array item becomes its own pictogramDescription element with no
        ''' wrapper element, and a Nothing or empty array writes none.
        ''' </summary>
        Private pictogramDescriptionField() As _PictogramEnum
        
        ''' <summary>
        ''' Optional like the base's Boolean elements; written only while
        ''' presenceOfRedTriangleSpecified is True.
        ''' </summary>
        Private presenceOfRedTriangleField As Boolean
        
        Private presenceOfRedTriangleFieldSpecified As Boolean
        
        ''' <summary>
        ''' Each item is written as a separate displayedNumericalInformation element. IsNullable
        ''' lets a Nothing item be written as an xsi:nil element, so the positions of the remaining
        ''' items are kept.
        ''' </summary>
        Private displayedNumericalInformationField() As DisplayedNumericalInformation
        
        Private _regularPictogramExtensionField As _ExtensionType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("pictogramDescription", IsNullable:=true, Order:=0)>  _
        Public Property pictogramDescription() As _PictogramEnum()
            Get
                Return Me.pictogramDescriptionField
            End Get
            Set
                ' Only assigning a new array runs this setter; changing items of the current array
                ' in place raises no event.
                Me.pictogramDescriptionField = value
                Me.RaisePropertyChanged("pictogramDescription")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property presenceOfRedTriangle() As Boolean
            Get
                Return Me.presenceOfRedTriangleField
            End Get
            Set
                Me.presenceOfRedTriangleField = value
                Me.RaisePropertyChanged("presenceOfRedTriangle")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property presenceOfRedTriangleSpecified() As Boolean
            Get
                Return Me.presenceOfRedTriangleFieldSpecified
            End Get
            Set
                Me.presenceOfRedTriangleFieldSpecified = value
                Me.RaisePropertyChanged("presenceOfRedTriangleSpecified")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("displayedNumericalInformation", IsNullable:=true, Order:=2)>  _
        Public Property displayedNumericalInformation() As DisplayedNumericalInformation()
            Get
                Return Me.displayedNumericalInformationField
            End Get
            Set
                ' As with pictogramDescription, listeners learn of a replaced array but not of
                ' edits to its items.
                Me.displayedNumericalInformationField = value
                Me.RaisePropertyChanged("displayedNumericalInformation")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property _regularPictogramExtension() As _ExtensionType
            Get
                ' Last element of a RegularPictogram at Order 3, after the eight inherited
                ' Pictogram elements and the three above.
                Return Me._regularPictogramExtensionField
            End Get
            Set
                Me._regularPictogramExtensionField = value
                Me.RaisePropertyChanged("_regularPictogramExtension")
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/vms")>  _
    Partial Public Class CompositePictogram
        Inherits Pictogram
        
        ''' <summary>
        ''' A single enum value, unlike RegularPictogram's array under the same element name; with
        ''' no Specified flag it is always written first among this class's own elements.
        ''' </summary>
        Private pictogramDescriptionField As _CompositePictogramEnum
        
        ''' <summary>
        ''' Embeds one RegularPictogram as a child element, which carries its own full copy of the
        ''' Pictogram base elements in addition to those of this composite.
        ''' </summary>
        Private regularPictogramField As RegularPictogram
        
        Private _compositePictogramExtensionField As _ExtensionType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property pictogramDescription() As _CompositePictogramEnum
            Get
                Return Me.pictogramDescriptionField
            End Get
            Set
                Me.pictogramDescriptionField = value
                Me.RaisePropertyChanged("pictogramDescription")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property regularPictogram() As RegularPictogram
            Get
                Return Me.regularPictogramField
            End Get
            Set
                ' Replacing the embedded pictogram raises "regularPictogram" here; changes made
                ' inside the embedded object are raised only on that object.
                Me.regularPictogramField = value
                Me.RaisePropertyChanged("regularPictogram")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property _compositePictogramExtension() As _ExtensionType
            Get
                Return Me._compositePictogramExtensionField
            End Get
            Set
                Me._compositePictogramExtensionField = value
                Me.RaisePropertyChanged("_compositePictogramExtension")
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/vms")>  _
    Partial Public Class _MultiPageDisplayPageNumberDisplayAreaSettings
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Declared as the abstract DisplayAreaSettings, so the object assigned must be one of the
        ''' types listed by XmlInclude on that class; the writer adds an xsi:type naming it, and
        ''' reading builds that concrete type again.
        ''' </summary>
        Private displayAreaSettingsField As DisplayAreaSettings
        
        ''' <summary>
        ''' Written as an XML attribute of the enclosing element rather than as a child element, and
        ''' always present because it has no Specified flag, so a page never set shows as 0.
        ''' </summary>
        Private pageNumberField As Integer
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property displayAreaSettings() As DisplayAreaSettings
            Get
                Return Me.displayAreaSettingsField
            End Get
            Set
                Me.displayAreaSettingsField = value
                Me.RaisePropertyChanged("displayAreaSettings")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property pageNumber() As Integer
            Get
                Return Me.pageNumberField
            End Get
            Set
                ' Any Integer is accepted, zero and negative values included; nothing here checks
                ' the page range.
                Me.pageNumberField = value
                Me.RaisePropertyChanged("pageNumber")
            End Set
        End Property
        
        '''<remarks/>
        <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>  _
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        '''<remarks/>
        <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>  _
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' This class is not a DisplayAreaSettings, so its event reports only the page number
            ' and the reference swap, not changes inside the settings object.
            Dim propertyChangedHandler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChangedHandler) Is Nothing) Then
                propertyChangedHandler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TextDisplay)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(SupplementaryInformationDisplay)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(SupplementaryText)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(SupplementaryPictogram)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(PictogramDisplay)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(MultiPageDisplay)),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/vms")>  _
    Partial Public MustInherit Class DisplayAreaSettings
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Optional Boolean written at Order 0 only when isBlankSpecified is True; every display
        ''' subclass inherits it ahead of its own elements.
        ''' </summary>
        Private isBlankField As Boolean
        
        Private isBlankFieldSpecified As Boolean
        
        ''' <summary>
        ''' Same pairing: legallyBinding is written only while legallyBindingSpecified is True, and
        ''' it stays False after reading a document that omits it.
        ''' </summary>
        Private legallyBindingField As Boolean
        
        Private legallyBindingFieldSpecified As Boolean
        
        ''' <summary>
        ''' Text of the legal basis as a MultilingualString; Nothing omits the element regardless of
        ''' legallyBinding.
        ''' </summary>
        Private legalBasisField As MultilingualString
        
        ''' <summary>
        ''' Fourth and last base element; subclass elements follow it, for example a TextDisplay
        ''' writes these four, then textCode, textImageUrl, textLine and its own extension.
        ''' </summary>
        Private _displayAreaSettingsExtensionField As _ExtensionType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property isBlank() As Boolean
            Get
                Return Me.isBlankField
            End Get
            Set
                Me.isBlankField = value
                Me.RaisePropertyChanged("isBlank")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property isBlankSpecified() As Boolean
            Get
                Return Me.isBlankFieldSpecified
            End Get
            Set
                Me.isBlankFieldSpecified = value
                Me.RaisePropertyChanged("isBlankSpecified")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property legallyBinding() As Boolean
            Get
                Return Me.legallyBindingField
            End Get
            Set
                Me.legallyBindingField = value
                Me.RaisePropertyChanged("legallyBinding")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property legallyBindingSpecified() As Boolean
            Get
                Return Me.legallyBindingFieldSpecified
            End Get
            Set
                Me.legallyBindingFieldSpecified = value
                Me.RaisePropertyChanged("legallyBindingSpecified")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property legalBasis() As MultilingualString
            Get
                Return Me.legalBasisField
            End Get
            Set
                Me.legalBasisField = value
                Me.RaisePropertyChanged("legalBasis")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property _displayAreaSettingsExtension() As _ExtensionType
            Get
                Return Me._displayAreaSettingsExtensionField
            End Get
            Set
                Me._displayAreaSettingsExtensionField = value
                Me.RaisePropertyChanged("_displayAreaSettingsExtension")
            End Set
        End Property
        
        '''<remarks/>
        <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>  _
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        '''<remarks/>
        <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>  _
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Every display subclass shown here raises its notifications through this method,
            ' because only this base class declares the event.
            Dim propertyChangedHandler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChangedHandler) Is Nothing) Then
                propertyChangedHandler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/vms")>  _
    Partial Public Class TextDisplay
        Inherits DisplayAreaSettings
        
        ''' <summary>
        ''' Plain string element; Nothing omits it and no format is checked here.
        ''' </summary>
        Private textCodeField As String
        
        ''' <summary>
        ''' Typed anyURI for the schema but held as a plain string, so this class neither parses nor
        ''' validates it as a Uri.
        ''' </summary>
        Private textImageUrlField As String
        
        ''' <summary>
        ''' Flat repeated textLine elements. A Nothing item becomes an xsi:nil element so the line
        ''' positions are kept. A Nothing array writes no lines.
        ''' </summary>
        Private textLineField() As _TextDisplayLineIndexTextLine
        
        Private _textDisplayExtensionField As _ExtensionType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property textCode() As String
            Get
                Return Me.textCodeField
            End Get
            Set
                Me.textCodeField = value
                Me.RaisePropertyChanged("textCode")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="anyURI", Order:=1)>  _
        Public Property textImageUrl() As String
            Get
                Return Me.textImageUrlField
            End Get
            Set
                Me.textImageUrlField = value
                Me.RaisePropertyChanged("textImageUrl")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("textLine", IsNullable:=true, Order:=2)>  _
        Public Property textLine() As _TextDisplayLineIndexTextLine()
            Get
                Return Me.textLineField
            End Get
            Set
                Me.textLineField = value
                Me.RaisePropertyChanged("textLine")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property _textDisplayExtension() As _ExtensionType
            Get
                Return Me._textDisplayExtensionField
            End Get
            Set
                Me._textDisplayExtensionField = value
                Me.RaisePropertyChanged("_textDisplayExtension")
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(SupplementaryText)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(SupplementaryPictogram)),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/vms")>  _
    Partial Public MustInherit Class SupplementaryInformationDisplay
        Inherits DisplayAreaSettings
        
        ''' <summary>
        ''' The only element this abstract layer adds. For a SupplementaryText it sits between the
        ''' four DisplayAreaSettings elements and textLine, followed last by
        ''' _supplementaryTextExtension.
        ''' </summary>
        Private _supplementaryInformationDisplayExtensionField As _ExtensionType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property _supplementaryInformationDisplayExtension() As _ExtensionType
            Get
                Return Me._supplementaryInformationDisplayExtensionField
            End Get
            Set
                Me._supplementaryInformationDisplayExtensionField = value
                Me.RaisePropertyChanged("_supplementaryInformationDisplayExtension")
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/vms")>  _
    Partial Public Class SupplementaryText
        Inherits SupplementaryInformationDisplay
        
        ''' <summary>
        ''' A single TextLine, unlike TextDisplay's array under the same element name; both raise
        ''' "textLine", so a handler must check the sender's type to know which one changed.
        ''' </summary>
        Private textLineField As TextLine
        
        Private _supplementaryTextExtensionField As _ExtensionType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property textLine() As TextLine
            Get
                Return Me.textLineField
            End Get
            Set
                Me.textLineField = value
                Me.RaisePropertyChanged("textLine")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property _supplementaryTextExtension() As _ExtensionType
            Get
                Return Me._supplementaryTextExtensionField
            End Get
            Set
                Me._supplementaryTextExtensionField = value
                Me.RaisePropertyChanged("_supplementaryTextExtension")
            End Set
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/vms")>  _
    Partial Public Class SupplementaryPictogram
        Inherits SupplementaryInformationDisplay
        
        ''' <summary>
        ''' Enum with no Specified flag, always written first among this class's elements.
        ''' </summary>
        Private pictogramDescriptionField As _SupplementalPictogramEnum
        
        ''' <summary>
        ''' Free-text code beside the enum; Nothing omits it, and nothing here ties its value to
        ''' pictogramDescription.
        ''' </summary>
        Private pictogramCodeField As String
        
        ''' <summary>
        ''' Another anyURI element held as a plain string; it is written exactly as assigned.
        ''' </summary>
        Private pictogramUrlField As String
        
        Private additionalDescriptionField As MultilingualString
        
        ''' <summary>
        ''' Repeats the flashing pair from Pictogram on a separate base, so a SupplementaryPictogram
        ''' is not a Pictogram and code that handles Pictogram does not cover it.
        ''' </summary>
        Private pictogramFlashingField As Boolean
        
        ''' <summary>
        ''' Must be True for pictogramFlashing to be written at Order 4; reading sets it when the
        ''' element is present.
        ''' </summary>
        Private pictogramFlashingFieldSpecified As Boolean
        
        ''' <summary>
        ''' Always written at Order 5, using the enum's zero value if it was never set.
        ''' </summary>
        Private pictogramInformationTypeField As _InformationTypeEnum
        
        ''' <summary>
        ''' Closes the sequence at Order 6, after the four DisplayAreaSettings elements, the
        ''' supplementary extension and the six elements above.
        ''' </summary>
        Private _supplementaryPictogramExtensionField As _ExtensionType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property pictogramDescription() As _SupplementalPictogramEnum
            Get
                Return Me.pictogramDescriptionField
            End Get
            Set
                Me.pictogramDescriptionField = value
                Me.RaisePropertyChanged("pictogramDescription")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property pictogramCode() As String
            Get
                Return Me.pictogramCodeField
            End Get
            Set
                Me.pictogramCodeField = value
                Me.RaisePropertyChanged("pictogramCode")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="anyURI", Order:=2)>  _
        Public Property pictogramUrl() As String
            Get
                Return Me.pictogramUrlField
            End Get
            Set
                Me.pictogramUrlField = value
                Me.RaisePropertyChanged("pictogramUrl")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property additionalDescription() As MultilingualString
            Get
                Return Me.additionalDescriptionField
            End Get
            Set
                Me.additionalDescriptionField = value
                Me.RaisePropertyChanged("additionalDescription")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property pictogramFlashing() As Boolean
            Get
                Return Me.pictogramFlashingField
            End Get
            Set
                Me.pictogramFlashingField = value
                Me.RaisePropertyChanged("pictogramFlashing")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property pictogramFlashingSpecified() As Boolean
            Get
                Return Me.pictogramFlashingFieldSpecified
            End Get
            Set
                Me.pictogramFlashingFieldSpecified = value
                Me.RaisePropertyChanged("pictogramFlashingSpecified")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=5)>  _
        Public Property pictogramInformationType() As _InformationTypeEnum
            Get
                Return Me.pictogramInformationTypeField
            End Get
            Set
                Me.pictogramInformationTypeField = value
                Me.RaisePropertyChanged("pictogramInformationType")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=6)>  _
        Public Property _supplementaryPictogramExtension() As _ExtensionType
            Get
                Return Me._supplementaryPictogramExtensionField
            End Get
            Set
                ' As in every setter, the event fires even when the same extension object is
                ' assigned again.
                Me._supplementaryPictogramExtensionField = value
                Me.RaisePropertyChanged("_supplementaryPictogramExtension")
            End Set
        End Property
    End Class
End Namespace
