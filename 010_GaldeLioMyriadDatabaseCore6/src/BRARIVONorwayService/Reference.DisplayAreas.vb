' Holds data classes that XmlSerializer maps to and from XML describing the areas of a display.
' There is a base display-area type with three derived kinds (text, supplementary panel and
' pictogram), four wrapper types that pair an enumeration value with an optional extended string,
' and a geometry type for size and position. Each property setter stores the value and then raises
' PropertyChanged with the property's name, so listeners hear of every assignment. Optional
' value-type elements are paired with Boolean ...Specified flags that decide whether the element
' is written. The Order settings fix the element sequence the serializer reads and writes.
Option Strict On
Option Explicit On

Imports System
Imports System.CodeDom.Compiler
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Xml.Serialization

Namespace BRARIVONorwayService
    
    ''' <summary>
    ''' The XmlInclude entries register the three subclasses with the serializer. A member typed as
    ''' DisplayArea can then hold any of them. On writing, the element is tagged with xsi:type
    ''' naming the subclass. On reading, that tag makes the serializer create the matching subclass
    ''' instead of a plain DisplayArea.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/vms"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TextDisplayArea)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(SupplementaryPanelArea)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(PictogramDisplayArea))>  _
    Public Class DisplayArea
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' A Boolean always holds a value, so on its own this field cannot tell an explicit False
        ''' from an absent element. The companion flag below makes that distinction.
        ''' </summary>
        Private sequencingCapableField As Boolean
        
        ''' <summary>
        ''' The serializer writes sequencingCapable only while this flag is True, and sets the flag
        ''' to True when it reads the element. Assigning sequencingCapable does not touch this flag.
        ''' A caller who wants the value emitted, even True, must also set
        ''' sequencingCapableSpecified to True.
        ''' </summary>
        Private sequencingCapableFieldSpecified As Boolean
        
        ''' <summary>
        ''' Holds a numeric schema value as text. Nothing in this class parses it or checks that it
        ''' is a non-negative integer. Nothing (null) leaves the element out of the XML.
        ''' </summary>
        Private maxNumberOfSequentialPagesField As String
        
        ''' <summary>
        ''' The four position members are wrapper objects rather than bare enumerations, so each can
        ''' be Nothing, in which case its element is omitted. Nothing here stops both the absolute
        ''' and the relative form from being set at once; both are then written.
        ''' </summary>
        Private positionXAbsoluteField As _PositionXAbsoluteEnum
        
        Private positionXRelativeToPreviousField As _PositionXRelativeEnum
        
        Private positionYAbsoluteField As _PositionYAbsoluteEnum
        
        Private positionYRelativeToPreviousField As _PositionYRelativeEnum
        
        Private displayGeometryField As DisplayGeometry
        
        ''' <summary>
        ''' Each array entry becomes its own overriddenLaneAssociation element, repeated directly
        ''' inside the display area with no enclosing list element. A Nothing array writes none of
        ''' them.
        ''' </summary>
        Private overriddenLaneAssociationField() As Lane
        
        ''' <summary>
        ''' The extension slot is the last element in the sequence, so any extension content follows
        ''' all standard elements.
        ''' </summary>
        Private _displayAreaExtensionField As _ExtensionType
        
        ''' <summary>
        ''' Order numbers 0 to 8 fix the sequence of this class's elements on output and the
        ''' sequence expected on input. XmlSerializer rejects a type in which some serialized
        ''' members have Order and others do not, so a property added here needs an Order value as
        ''' well.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property sequencingCapable() As Boolean
            Get
                Return Me.sequencingCapableField
            End Get
            Set
                Me.sequencingCapableField = value
                Me.RaisePropertyChanged("sequencingCapable")
            End Set
        End Property
        
        ''' <summary>
        ''' XmlIgnore keeps the flag itself out of the XML. The serializer still finds it by its
        ''' name, the element name plus "Specified", and uses it to gate writing of
        ''' sequencingCapable.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property sequencingCapableSpecified() As Boolean
            Get
                Return Me.sequencingCapableFieldSpecified
            End Get
            Set
                Me.sequencingCapableFieldSpecified = value
                Me.RaisePropertyChanged("sequencingCapableSpecified")
            End Set
        End Property
        
        ''' <summary>
        ''' DataType tells the serializer to treat the text as the schema's nonNegativeInteger type
        ''' while the property stays a String. Callers must format and parse the number themselves;
        ''' for example, "4" is written as the element text 4.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=1)>  _
        Public Property maxNumberOfSequentialPages() As String
            Get
                Return Me.maxNumberOfSequentialPagesField
            End Get
            Set
                Me.maxNumberOfSequentialPagesField = value
                Me.RaisePropertyChanged("maxNumberOfSequentialPages")
            End Set
        End Property
        
        ''' <summary>
        ''' When the stored wrapper is Nothing, the positionXAbsolute element is skipped. Otherwise
        ''' it is written with the wrapper's enumeration value as text and its extended value as an
        ''' attribute.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property positionXAbsolute() As _PositionXAbsoluteEnum
            Get
                Return Me.positionXAbsoluteField
            End Get
            Set
                Me.positionXAbsoluteField = value
                Me.RaisePropertyChanged("positionXAbsolute")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property positionXRelativeToPrevious() As _PositionXRelativeEnum
            Get
                Return Me.positionXRelativeToPreviousField
            End Get
            Set
                Me.positionXRelativeToPreviousField = value
                Me.RaisePropertyChanged("positionXRelativeToPrevious")
            End Set
        End Property
        
        ''' <summary>
        ''' As with the X members, the absolute and relative Y members are independent. Each is
        ''' written whenever it is non-Nothing, in Order 4 then 5.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property positionYAbsolute() As _PositionYAbsoluteEnum
            Get
                Return Me.positionYAbsoluteField
            End Get
            Set
                Me.positionYAbsoluteField = value
                Me.RaisePropertyChanged("positionYAbsolute")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=5)>  _
        Public Property positionYRelativeToPrevious() As _PositionYRelativeEnum
            Get
                Return Me.positionYRelativeToPreviousField
            End Get
            Set
                Me.positionYRelativeToPreviousField = value
                Me.RaisePropertyChanged("positionYRelativeToPrevious")
            End Set
        End Property
        
        ''' <summary>
        ''' The geometry is a nested element written from the DisplayGeometry object, whose own
        ''' members carry their own Order and Specified rules. Replacing the object raises the event
        ''' here; changing a member inside it raises only DisplayGeometry's own event.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=6)>  _
        Public Property displayGeometry() As DisplayGeometry
            Get
                Return Me.displayGeometryField
            End Get
            Set
                Me.displayGeometryField = value
                Me.RaisePropertyChanged("displayGeometry")
            End Set
        End Property
        
        ''' <summary>
        ''' IsNullable makes a Nothing entry inside the array be written as an element marked
        ''' xsi:nil instead of being dropped. An array of three lanes with a Nothing in the middle
        ''' therefore still yields three elements.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("overriddenLaneAssociation", IsNullable:=true, Order:=7)>  _
        Public Property overriddenLaneAssociation() As Lane()
            Get
                Return Me.overriddenLaneAssociationField
            End Get
            Set
                Me.overriddenLaneAssociationField = value
                Me.RaisePropertyChanged("overriddenLaneAssociation")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=8)>  _
        Public Property _displayAreaExtension() As _ExtensionType
            Get
                Return Me._displayAreaExtensionField
            End Get
            Set
                Me._displayAreaExtensionField = value
                Me.RaisePropertyChanged("_displayAreaExtension")
            End Set
        End Property
        
        ''' <summary>
        ''' Every setter in this class and in the three subclasses raises this one event. When no
        ''' handler is attached, RaiseEvent does nothing.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Protected so the derived area types can raise the shared event with their own property
        ''' names; the sender is the actual instance, which may be a subclass. There is no
        ''' comparison with the old value. Assigning True to sequencingCapable when it is already
        ''' True still raises "sequencingCapable".
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Wraps PositionXAbsoluteEnum so the value can carry an attribute. The element text is the
    ''' enumeration member's name, and _extendedValue becomes an attribute on the same element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/vms")>  _
    Public Class _PositionXAbsoluteEnum
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Nothing leaves the _extendedValue attribute off the element. Any other string, including
        ''' an empty one, is written as given.
        ''' </summary>
        Private _extendedValueField As String
        
        ''' <summary>
        ''' The value has no Specified flag, so whenever the wrapper object exists its text is
        ''' written, even if Value was never assigned.
        ''' </summary>
        Private valueField As PositionXAbsoluteEnum
        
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
        ''' XmlText places the enumeration value as the content of the element rather than as a
        ''' child element, so the wrapper appears in XML as a single element with text and an
        ''' optional attribute.
        ''' </summary>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As PositionXAbsoluteEnum
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
                Me.RaisePropertyChanged("Value")
            End Set
        End Property
        
        ''' <summary>
        ''' This event belongs to the wrapper alone. Listeners on the owning DisplayArea are not
        ''' told when Value or _extendedValue changes inside an existing wrapper, only when the
        ''' wrapper object is replaced.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Serves DisplayArea.positionXRelativeToPrevious. It has the same text-plus-attribute layout
    ''' and the same separate change event as the absolute X wrapper, but holds a
    ''' PositionXRelativeEnum member.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/vms")>  _
    Public Class _PositionXRelativeEnum
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private _extendedValueField As String
        
        Private valueField As PositionXRelativeEnum
        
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
        Public Property Value() As PositionXRelativeEnum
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
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Serves DisplayArea.positionYAbsolute. The element text is a PositionYAbsoluteEnum member
    ''' name, with _extendedValue as an optional attribute.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/vms")>  _
    Public Class _PositionYAbsoluteEnum
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private _extendedValueField As String
        
        Private valueField As PositionYAbsoluteEnum
        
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
        Public Property Value() As PositionYAbsoluteEnum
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
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Serves DisplayArea.positionYRelativeToPrevious, with a PositionYRelativeEnum member as
    ''' element text and the same optional _extendedValue attribute.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/vms")>  _
    Public Class _PositionYRelativeEnum
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private _extendedValueField As String
        
        Private valueField As PositionYRelativeEnum
        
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
        Public Property Value() As PositionYRelativeEnum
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
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Carries pixel counts as text and physical size and position as Single values. Each Single
    ''' has its own Specified flag, so any of the four can be left out independently of the others.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/vms")>  _
    Public Class DisplayGeometry
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' The pixel counts are strings under the nonNegativeInteger schema type. Nothing omits the
        ''' element, and no check here ties them to the physical width or height below.
        ''' </summary>
        Private pixelsAcrossField As String
        
        Private pixelsDownField As String
        
        ''' <summary>
        ''' Defaults to 0 and is written only while displayHeightSpecified is True. For example,
        ''' setting displayHeight to 1.5 but leaving the flag False produces no displayHeight
        ''' element.
        ''' </summary>
        Private displayHeightField As Single
        
        ''' <summary>
        ''' The serializer sets this flag to True when it reads a displayHeight element, so after
        ''' loading, the flag shows whether the value came from the XML.
        ''' </summary>
        Private displayHeightFieldSpecified As Boolean
        
        ''' <summary>
        ''' Follows the same rule as displayHeight: the Single value is emitted only with
        ''' displayWidthSpecified True, and setting the width does not raise the flag automatically.
        ''' </summary>
        Private displayWidthField As Single
        
        Private displayWidthFieldSpecified As Boolean
        
        ''' <summary>
        ''' Horizontal position as a Single. An explicit 0 and an absent value are distinguished
        ''' only by positionXSpecified, not by the number.
        ''' </summary>
        Private positionXField As Single
        
        Private positionXFieldSpecified As Boolean
        
        ''' <summary>
        ''' Vertical position as a Single, gated by positionYSpecified in the same way as positionX.
        ''' </summary>
        Private positionYField As Single
        
        Private positionYFieldSpecified As Boolean
        
        ''' <summary>
        ''' The extension element comes last, at Order 6, after the pixel, size and position
        ''' elements.
        ''' </summary>
        Private _displayGeometryExtensionField As _ExtensionType
        
        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=0)>  _
        Public Property pixelsAcross() As String
            Get
                Return Me.pixelsAcrossField
            End Get
            Set
                Me.pixelsAcrossField = value
                Me.RaisePropertyChanged("pixelsAcross")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=1)>  _
        Public Property pixelsDown() As String
            Get
                Return Me.pixelsDownField
            End Get
            Set
                Me.pixelsDownField = value
                Me.RaisePropertyChanged("pixelsDown")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property displayHeight() As Single
            Get
                Return Me.displayHeightField
            End Get
            Set
                Me.displayHeightField = value
                Me.RaisePropertyChanged("displayHeight")
            End Set
        End Property
        
        ''' <summary>
        ''' Hidden from the XML by XmlIgnore but matched by name to displayHeight. Its setter raises
        ''' its own change notification, separate from the one for the value.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property displayHeightSpecified() As Boolean
            Get
                Return Me.displayHeightFieldSpecified
            End Get
            Set
                Me.displayHeightFieldSpecified = value
                Me.RaisePropertyChanged("displayHeightSpecified")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property displayWidth() As Single
            Get
                Return Me.displayWidthField
            End Get
            Set
                Me.displayWidthField = value
                Me.RaisePropertyChanged("displayWidth")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property displayWidthSpecified() As Boolean
            Get
                Return Me.displayWidthFieldSpecified
            End Get
            Set
                Me.displayWidthFieldSpecified = value
                Me.RaisePropertyChanged("displayWidthSpecified")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property positionX() As Single
            Get
                Return Me.positionXField
            End Get
            Set
                Me.positionXField = value
                Me.RaisePropertyChanged("positionX")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property positionXSpecified() As Boolean
            Get
                Return Me.positionXFieldSpecified
            End Get
            Set
                Me.positionXFieldSpecified = value
                Me.RaisePropertyChanged("positionXSpecified")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=5)>  _
        Public Property positionY() As Single
            Get
                Return Me.positionYField
            End Get
            Set
                Me.positionYField = value
                Me.RaisePropertyChanged("positionY")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property positionYSpecified() As Boolean
            Get
                Return Me.positionYFieldSpecified
            End Get
            Set
                Me.positionYFieldSpecified = value
                Me.RaisePropertyChanged("positionYSpecified")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=6)>  _
        Public Property _displayGeometryExtension() As _ExtensionType
            Get
                Return Me._displayGeometryExtensionField
            End Get
            Set
                Me._displayGeometryExtensionField = value
                Me.RaisePropertyChanged("_displayGeometryExtension")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Same unconditional raise as in DisplayArea: every assignment notifies, changed or not,
        ''' and nothing is raised when no handler is attached.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Inherits every DisplayArea element and adds text-specific limits. The serializer writes the
    ''' base elements first, in their Order 0 to 8, then these. The Order numbers here restart at 0
    ''' because they rank members within this class only.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/vms")>  _
    Public Class TextDisplayArea
        Inherits DisplayArea
        
        ''' <summary>
        ''' Boolean with a companion flag. proportionalFont is written only while
        ''' proportionalFontSpecified is True, and reading the element sets that flag.
        ''' </summary>
        Private proportionalFontField As Boolean
        
        Private proportionalFontFieldSpecified As Boolean
        
        ''' <summary>
        ''' Character and row limits are kept as nonNegativeInteger text. Nothing omits the element,
        ''' and no parsing or range check happens in this class.
        ''' </summary>
        Private maxNumberOfCharactersField As String
        
        Private maxNumberOfRowsField As String
        
        Private textCodeListIdentifierField As String
        
        Private maxFontHeightField As String
        
        ''' <summary>
        ''' The minimum and maximum font values are stored independently, with no check that a
        ''' minimum is at most its maximum. A minFontHeight of "20" with a maxFontHeight of "10" is
        ''' kept and written unchanged.
        ''' </summary>
        Private minFontHeightField As String
        
        Private maxFontWidthField As String
        
        Private minFontWidthField As String
        
        Private maxFontSpacingField As String
        
        Private minFontSpacingField As String
        
        Private _textDisplayAreaExtensionField As _ExtensionType
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property proportionalFont() As Boolean
            Get
                Return Me.proportionalFontField
            End Get
            Set
                Me.proportionalFontField = value
                ' Calls the inherited protected raiser, so this change reaches handlers of the
                ' single PropertyChanged event declared in DisplayArea, with this TextDisplayArea
                ' as sender.
                Me.RaisePropertyChanged("proportionalFont")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property proportionalFontSpecified() As Boolean
            Get
                Return Me.proportionalFontFieldSpecified
            End Get
            Set
                Me.proportionalFontFieldSpecified = value
                Me.RaisePropertyChanged("proportionalFontSpecified")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=1)>  _
        Public Property maxNumberOfCharacters() As String
            Get
                Return Me.maxNumberOfCharactersField
            End Get
            Set
                Me.maxNumberOfCharactersField = value
                Me.RaisePropertyChanged("maxNumberOfCharacters")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=2)>  _
        Public Property maxNumberOfRows() As String
            Get
                Return Me.maxNumberOfRowsField
            End Get
            Set
                Me.maxNumberOfRowsField = value
                Me.RaisePropertyChanged("maxNumberOfRows")
            End Set
        End Property
        
        ''' <summary>
        ''' A plain string with no DataType, so any text is written as is. Nothing leaves the
        ''' element out.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property textCodeListIdentifier() As String
            Get
                Return Me.textCodeListIdentifierField
            End Get
            Set
                Me.textCodeListIdentifierField = value
                Me.RaisePropertyChanged("textCodeListIdentifier")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=4)>  _
        Public Property maxFontHeight() As String
            Get
                Return Me.maxFontHeightField
            End Get
            Set
                Me.maxFontHeightField = value
                Me.RaisePropertyChanged("maxFontHeight")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=5)>  _
        Public Property minFontHeight() As String
            Get
                Return Me.minFontHeightField
            End Get
            Set
                Me.minFontHeightField = value
                Me.RaisePropertyChanged("minFontHeight")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=6)>  _
        Public Property maxFontWidth() As String
            Get
                Return Me.maxFontWidthField
            End Get
            Set
                Me.maxFontWidthField = value
                Me.RaisePropertyChanged("maxFontWidth")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=7)>  _
        Public Property minFontWidth() As String
            Get
                Return Me.minFontWidthField
            End Get
            Set
                Me.minFontWidthField = value
                Me.RaisePropertyChanged("minFontWidth")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=8)>  _
        Public Property maxFontSpacing() As String
            Get
                Return Me.maxFontSpacingField
            End Get
            Set
                Me.maxFontSpacingField = value
                Me.RaisePropertyChanged("maxFontSpacing")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=9)>  _
        Public Property minFontSpacing() As String
            Get
                Return Me.minFontSpacingField
            End Get
            Set
                Me.minFontSpacingField = value
                Me.RaisePropertyChanged("minFontSpacing")
            End Set
        End Property
        
        ''' <summary>
        ''' The text-area extension is written after all text limits and after the base class's own
        ''' extension element, since base members come first.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=10)>  _
        Public Property _textDisplayAreaExtension() As _ExtensionType
            Get
                Return Me._textDisplayAreaExtensionField
            End Get
            Set
                Me._textDisplayAreaExtensionField = value
                Me.RaisePropertyChanged("_textDisplayAreaExtension")
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Inherits all DisplayArea elements and adds a code list identifier and a reference to a
    ''' pictogram area. Its setters notify through the base class's event.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/vms")>  _
    Public Class SupplementaryPanelArea
        Inherits DisplayArea
        
        ''' <summary>
        ''' Free text written as is. Nothing omits the element.
        ''' </summary>
        Private supplementaryPictogramCodeListIdentifierField As String
        
        Private relatedPictogramAreaField As String
        
        Private _supplementaryPanelAreaExtensionField As _ExtensionType
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property supplementaryPictogramCodeListIdentifier() As String
            Get
                Return Me.supplementaryPictogramCodeListIdentifierField
            End Get
            Set
                Me.supplementaryPictogramCodeListIdentifierField = value
                Me.RaisePropertyChanged("supplementaryPictogramCodeListIdentifier")
            End Set
        End Property
        
        ''' <summary>
        ''' Unlike the other numeric strings in this file, this uses the schema's integer type,
        ''' which allows negative values. It is still held as text and not checked here.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="integer", Order:=1)>  _
        Public Property relatedPictogramArea() As String
            Get
                Return Me.relatedPictogramAreaField
            End Get
            Set
                Me.relatedPictogramAreaField = value
                Me.RaisePropertyChanged("relatedPictogramArea")
            End Set
        End Property
        
        ''' <summary>
        ''' Extension element placed last within this subclass's own members.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property _supplementaryPanelAreaExtension() As _ExtensionType
            Get
                Return Me._supplementaryPanelAreaExtensionField
            End Get
            Set
                Me._supplementaryPanelAreaExtensionField = value
                Me.RaisePropertyChanged("_supplementaryPanelAreaExtension")
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Inherits all DisplayArea elements and adds the pictogram code list identifier and colour
    ''' count. Its setters raise the event declared in DisplayArea.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/vms")>  _
    Public Class PictogramDisplayArea
        Inherits DisplayArea
        
        ''' <summary>
        ''' Free text with no DataType. Nothing leaves the element out of the XML.
        ''' </summary>
        Private pictogramCodeListIdentifierField As String
        
        Private pictogramNumberOfColoursField As String
        
        Private _pictogramDisplayAreaExtensionField As _ExtensionType
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property pictogramCodeListIdentifier() As String
            Get
                Return Me.pictogramCodeListIdentifierField
            End Get
            Set
                Me.pictogramCodeListIdentifierField = value
                Me.RaisePropertyChanged("pictogramCodeListIdentifier")
            End Set
        End Property
        
        ''' <summary>
        ''' Colour count kept as nonNegativeInteger text. For example, "3" is written as the element
        ''' text 3, and no parsing is done here.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=1)>  _
        Public Property pictogramNumberOfColours() As String
            Get
                Return Me.pictogramNumberOfColoursField
            End Get
            Set
                Me.pictogramNumberOfColoursField = value
                Me.RaisePropertyChanged("pictogramNumberOfColours")
            End Set
        End Property
        
        ''' <summary>
        ''' Written last among this subclass's elements, after the code list identifier and colour
        ''' count.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property _pictogramDisplayAreaExtension() As _ExtensionType
            Get
                Return Me._pictogramDisplayAreaExtensionField
            End Get
            Set
                Me._pictogramDisplayAreaExtensionField = value
                Me.RaisePropertyChanged("_pictogramDisplayAreaExtension")
            End Set
        End Property
    End Class
    
End Namespace
