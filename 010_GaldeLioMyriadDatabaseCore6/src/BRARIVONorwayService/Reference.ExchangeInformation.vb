' Maps the exchange-information part of an XML message onto classes that XmlSerializer can read
' and write. ExchangeInformation is the outermost type in this file. It holds a message-type
' wrapper, an ExchangeContext, a payload object and an extension object, and it carries five plain
' attributes. ExchangeContext holds the protocol, operating mode and update method, plus the
' parties as Agent objects, and each Agent may hold an InternationalIdentifier. The four
' underscore-prefixed classes each pair an enum written as element text with an optional string
' attribute. Every class uses the same pattern, in which each setter stores its field and then
' raises PropertyChanged under the property's name.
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
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/exchangeInformation")>  _
    Public Class _UpdateMethodEnum
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Optional string written as an XML attribute beside the enum text; when it is Nothing the
        ''' attribute is left out on output, and input without the attribute leaves it Nothing.
        ''' </summary>
        Private _extendedValueField As String
        
        ''' <summary>
        ''' Enum serialized as the element's text content; because it is a value type it is never
        ''' absent, so an instance that was never assigned still writes the enum's zero value.
        ''' </summary>
        Private valueField As UpdateMethodEnum
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property _extendedValue() As String
            Get
                Return Me._extendedValueField
            End Get
            Set
                Me._extendedValueField = value
                ' The event is raised only after the field is stored, so a handler that reads the
                ' property sees the new value; it also fires when the new value equals the old
                ' one.
                Me.RaisePropertyChanged("_extendedValue")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As UpdateMethodEnum
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
                ' The string must match the property name exactly, because listeners compare it
                ' with property names; renaming the property without changing this literal stops
                ' bound listeners from reacting.
                Me.RaisePropertyChanged("Value")
            End Set
        End Property
        
        ''' <summary>
        ''' VB backs this event with a hidden field named PropertyChangedEvent that holds the
        ''' combined delegate; RaisePropertyChanged reads that field directly.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' The delegate is copied to a local first, so a handler removed on another thread
            ' between the check and the call cannot make the field Nothing during the invocation.
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            ' Nothing means there are no subscribers, and the change then goes unreported without
            ' any error.
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/exchangeInformation")>  _
    Public Class _OperatingModeEnum
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' A free string carried beside the enum value; no code here compares it with Value, so the
        ''' two may disagree.
        ''' </summary>
        Private _extendedValueField As String
        
        ''' <summary>
        ''' On input, element text that matches no member of the enum makes XmlSerializer throw
        ''' during deserialization rather than store a default.
        ''' </summary>
        Private valueField As OperatingModeEnum
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property _extendedValue() As String
            Get
                Return Me._extendedValueField
            End Get
            Set
                Me._extendedValueField = value
                ' The field is assigned before the event fires, so an exception thrown by a
                ' handler still leaves the new value in place.
                Me.RaisePropertyChanged("_extendedValue")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As OperatingModeEnum
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
                ' Handlers run synchronously on the setter's thread, so a slow handler delays
                ' every assignment, including assignments made during deserialization.
                Me.RaisePropertyChanged("Value")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Same snapshot-then-check pattern as in the other classes, so all event-raising code
            ' in this file behaves alike.
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/exchangeInformation")>  _
    Public Class _ProtocolTypeEnum
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Extra attribute text for the protocol wrapper; setting it does not change Value, and
        ''' setting Value does not clear it.
        ''' </summary>
        Private _extendedValueField As String
        
        ''' <summary>
        ''' Protocol chosen from a fixed enum; a protocol named only as free text belongs in
        ''' ExchangeContext.nonCodedExchangeProtocol instead.
        ''' </summary>
        Private valueField As ProtocolTypeEnum
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property _extendedValue() As String
            Get
                Return Me._extendedValueField
            End Get
            Set
                Me._extendedValueField = value
                ' Raised unconditionally, so assigning the same string twice produces two
                ' notifications.
                Me.RaisePropertyChanged("_extendedValue")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As ProtocolTypeEnum
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
                ' Reports the change under the name Value, which is the property name and not the
                ' XML element name that wraps this object.
                Me.RaisePropertyChanged("Value")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' No subscribers means the local is Nothing and the call is skipped.
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/exchangeInformation")>  _
    Public Class ExchangeContext
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' XmlSerializer writes these elements in their Order sequence, 0 through 8, and expects
        ''' that sequence on input. Once any element member of a type uses Order, every element
        ''' member must use it, so a new property needs its own Order value or serialization of the
        ''' type fails.
        ''' </summary>
        Private codedExchangeProtocolField As _ProtocolTypeEnum
        
        ''' <summary>
        ''' Version text is stored exactly as given; nothing here checks its format.
        ''' </summary>
        Private exchangeSpecificationVersionField As String
        
        ''' <summary>
        ''' A Nothing wrapper leaves the whole operatingMode element out; a non-Nothing wrapper
        ''' always writes its enum text.
        ''' </summary>
        Private operatingModeField As _OperatingModeEnum
        
        ''' <summary>
        ''' Follows the same omission rule as operatingMode: the element appears only when a wrapper
        ''' object is assigned.
        ''' </summary>
        Private updateMethodField As _UpdateMethodEnum
        
        ''' <summary>
        ''' Nothing ties this to codedExchangeProtocol, so both, either or neither may be set and
        ''' serialized together.
        ''' </summary>
        Private nonCodedExchangeProtocolField As String
        
        ''' <summary>
        ''' A single party; when it is Nothing no element is written for it.
        ''' </summary>
        Private supplierOrCisRequesterField As Agent
        
        ''' <summary>
        ''' Each array entry becomes its own clientOrCisProvider element with no enclosing list
        ''' element. Because the mapping is nullable, a Nothing entry is written as an empty element
        ''' marked xsi:nil instead of being skipped. For example, a three-entry array whose middle
        ''' entry is Nothing yields three elements, the second of them nil. A Nothing array writes
        ''' none.
        ''' </summary>
        Private clientOrCisProviderField() As Agent
        
        Private subscriptionField As Subscription
        
        Private _exchangeContextExtensionField As _ExtensionType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property codedExchangeProtocol() As _ProtocolTypeEnum
            Get
                Return Me.codedExchangeProtocolField
            End Get
            Set
                Me.codedExchangeProtocolField = value
                Me.RaisePropertyChanged("codedExchangeProtocol")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property exchangeSpecificationVersion() As String
            Get
                Return Me.exchangeSpecificationVersionField
            End Get
            Set
                Me.exchangeSpecificationVersionField = value
                Me.RaisePropertyChanged("exchangeSpecificationVersion")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property operatingMode() As _OperatingModeEnum
            Get
                Return Me.operatingModeField
            End Get
            Set
                Me.operatingModeField = value
                Me.RaisePropertyChanged("operatingMode")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property updateMethod() As _UpdateMethodEnum
            Get
                Return Me.updateMethodField
            End Get
            Set
                Me.updateMethodField = value
                Me.RaisePropertyChanged("updateMethod")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property nonCodedExchangeProtocol() As String
            Get
                Return Me.nonCodedExchangeProtocolField
            End Get
            Set
                Me.nonCodedExchangeProtocolField = value
                Me.RaisePropertyChanged("nonCodedExchangeProtocol")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=5)>  _
        Public Property supplierOrCisRequester() As Agent
            Get
                Return Me.supplierOrCisRequesterField
            End Get
            Set
                Me.supplierOrCisRequesterField = value
                Me.RaisePropertyChanged("supplierOrCisRequester")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("clientOrCisProvider", IsNullable:=true, Order:=6)>  _
        Public Property clientOrCisProvider() As Agent()
            Get
                ' Returns the stored array reference, so a caller that edits its entries changes
                ' this object's state directly.
                Return Me.clientOrCisProviderField
            End Get
            Set
                ' Only assigning a new array raises the event; replacing an entry of the existing
                ' array in place reports nothing.
                Me.clientOrCisProviderField = value
                Me.RaisePropertyChanged("clientOrCisProvider")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=7)>  _
        Public Property subscription() As Subscription
            Get
                ' Returns Nothing until it is assigned or until a subscription element is read
                ' from input.
                Return Me.subscriptionField
            End Get
            Set
                Me.subscriptionField = value
                Me.RaisePropertyChanged("subscription")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=8)>  _
        Public Property _exchangeContextExtension() As _ExtensionType
            Get
                Return Me._exchangeContextExtensionField
            End Get
            Set
                Me._exchangeContextExtensionField = value
                Me.RaisePropertyChanged("_exchangeContextExtension")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' The snapshot keeps the later null check and invocation consistent with each other,
            ' even if subscribers change concurrently.
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/exchangeInformation")>  _
    Public Class Agent
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Every member of Agent is optional, and each one left as Nothing is omitted; an Agent
        ''' with only name set serializes as a single name child element.
        ''' </summary>
        Private addressField As String
        
        Private nameField As String
        
        Private referenceIDField As String
        
        ''' <summary>
        ''' Held as plain text with no URI parsing or validation, so malformed values pass through
        ''' unchanged in both directions.
        ''' </summary>
        Private serviceURLField As String
        
        ''' <summary>
        ''' Nested object; edits inside it raise that object's own PropertyChanged, not this Agent's
        ''' event.
        ''' </summary>
        Private internationalIdentifierField As InternationalIdentifier
        
        ''' <summary>
        ''' Extension child element, placed last by its Order value of 5.
        ''' </summary>
        Private _agentExtensionField As _ExtensionType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property address() As String
            Get
                Return Me.addressField
            End Get
            Set
                Me.addressField = value
                Me.RaisePropertyChanged("address")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set
                Me.nameField = value
                Me.RaisePropertyChanged("name")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property referenceID() As String
            Get
                Return Me.referenceIDField
            End Get
            Set
                Me.referenceIDField = value
                ' The notification name equals the property name, referenceID, so bindings keyed
                ' on the property name pick it up.
                Me.RaisePropertyChanged("referenceID")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property serviceURL() As String
            Get
                Return Me.serviceURLField
            End Get
            Set
                Me.serviceURLField = value
                Me.RaisePropertyChanged("serviceURL")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property internationalIdentifier() As InternationalIdentifier
            Get
                Return Me.internationalIdentifierField
            End Get
            Set
                Me.internationalIdentifierField = value
                ' Fires when the reference is replaced, not when fields of the current
                ' InternationalIdentifier change.
                Me.RaisePropertyChanged("internationalIdentifier")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=5)>  _
        Public Property _agentExtension() As _ExtensionType
            Get
                Return Me._agentExtensionField
            End Get
            Set
                Me._agentExtensionField = value
                Me.RaisePropertyChanged("_agentExtension")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            ' An exception from any handler propagates to the code that set the property.
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>  _
    Public Class InternationalIdentifier
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' This class is mapped to the common XML namespace, not the exchangeInformation one, so
        ''' its child elements are expected in that namespace; changing the namespace changes which
        ''' input it accepts.
        ''' </summary>
        Private countryField As String
        
        ''' <summary>
        ''' Stored independently of country; nothing here checks that the two form a valid pair.
        ''' </summary>
        Private nationalIdentifierField As String
        
        ''' <summary>
        ''' The extension comes last at Order 2, after country and nationalIdentifier.
        ''' </summary>
        Private _internationalIdentifierExtensionField As _ExtensionType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property country() As String
            Get
                Return Me.countryField
            End Get
            Set
                Me.countryField = value
                Me.RaisePropertyChanged("country")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property nationalIdentifier() As String
            Get
                Return Me.nationalIdentifierField
            End Get
            Set
                Me.nationalIdentifierField = value
                ' Raised after the store, as in every setter in this file.
                Me.RaisePropertyChanged("nationalIdentifier")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property _internationalIdentifierExtension() As _ExtensionType
            Get
                Return Me._internationalIdentifierExtensionField
            End Get
            Set
                Me._internationalIdentifierExtensionField = value
                Me.RaisePropertyChanged("_internationalIdentifierExtension")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            ' When there are no handlers, the object behaves as a plain data holder.
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/exchangeInformation")>  _
    Public Class _MessageTypeEnum
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Optional attribute text for the message-type wrapper, kept separate from the enum value.
        ''' </summary>
        Private _extendedValueField As String
        
        ''' <summary>
        ''' Always written as the element text; when it is unassigned, it holds the enum's zero
        ''' value.
        ''' </summary>
        Private valueField As MessageTypeEnum
        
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
        Public Property Value() As MessageTypeEnum
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
                ' A notification fires for each assignment, including one that assigns the same
                ' enum value again.
                Me.RaisePropertyChanged("Value")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' The local copy ensures that the handler being checked is the same one that is
            ' called.
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/exchangeInformation")>  _
    Public Class ExchangeInformation
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' The four child elements follow Order 0 to 3: messageType, exchangeContext,
        ''' dynamicInformation, then the extension; input must keep that order.
        ''' </summary>
        Private messageTypeField As _MessageTypeEnum
        
        Private exchangeContextField As ExchangeContext
        
        ''' <summary>
        ''' Third child element, whose content is handled entirely by the DynamicInformation type;
        ''' when it is Nothing, the element is omitted.
        ''' </summary>
        Private dynamicInformationField As DynamicInformation
        
        Private _exchangeInformationExtensionField As _ExtensionType
        
        ''' <summary>
        ''' This property and the four after it are XML attributes of the ExchangeInformation
        ''' element, not child elements, so they take no Order value and may appear in any order in
        ''' input; a Nothing value omits its attribute.
        ''' </summary>
        Private modelBaseVersionField As String
        
        Private extensionNameField As String
        
        Private extensionVersionField As String
        
        Private profileNameField As String
        
        Private profileVersionField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property messageType() As _MessageTypeEnum
            Get
                Return Me.messageTypeField
            End Get
            Set
                Me.messageTypeField = value
                ' Replacing the wrapper raises messageType, but changing the Value of the existing
                ' wrapper raises only the wrapper's own event.
                Me.RaisePropertyChanged("messageType")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property exchangeContext() As ExchangeContext
            Get
                Return Me.exchangeContextField
            End Get
            Set
                Me.exchangeContextField = value
                ' Nested edits inside ExchangeContext are not forwarded here, so a listener that
                ' needs them must subscribe to the context object as well.
                Me.RaisePropertyChanged("exchangeContext")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property dynamicInformation() As DynamicInformation
            Get
                Return Me.dynamicInformationField
            End Get
            Set
                Me.dynamicInformationField = value
                Me.RaisePropertyChanged("dynamicInformation")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property _exchangeInformationExtension() As _ExtensionType
            Get
                Return Me._exchangeInformationExtensionField
            End Get
            Set
                Me._exchangeInformationExtensionField = value
                Me.RaisePropertyChanged("_exchangeInformationExtension")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property modelBaseVersion() As String
            Get
                Return Me.modelBaseVersionField
            End Get
            Set
                Me.modelBaseVersionField = value
                ' Stored as opaque text; nothing in this class compares it with
                ' exchangeSpecificationVersion or any other version field.
                Me.RaisePropertyChanged("modelBaseVersion")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property extensionName() As String
            Get
                Return Me.extensionNameField
            End Get
            Set
                Me.extensionNameField = value
                Me.RaisePropertyChanged("extensionName")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property extensionVersion() As String
            Get
                Return Me.extensionVersionField
            End Get
            Set
                Me.extensionVersionField = value
                ' Each of the attribute setters raises its own name, so listeners can tell the
                ' five attributes apart.
                Me.RaisePropertyChanged("extensionVersion")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property profileName() As String
            Get
                Return Me.profileNameField
            End Get
            Set
                Me.profileNameField = value
                Me.RaisePropertyChanged("profileName")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property profileVersion() As String
            Get
                Return Me.profileVersionField
            End Get
            Set
                Me.profileVersionField = value
                ' The last attribute setter; like the others, it does no validation before storing
                ' and notifying.
                Me.RaisePropertyChanged("profileVersion")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' This is the same event-raising helper as in the other classes; it is Protected, so
            ' code outside the class and its subclasses cannot raise the event.
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                ' A new PropertyChangedEventArgs is allocated for each call, so frequent
                ' assignments create one small object apiece.
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
End Namespace
