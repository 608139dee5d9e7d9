' Declares XML-serializable data classes for a status and subscription exchange message.
' XmlSerializer attributes map each property to an element, an attribute or a text node, and
' explicit Order values fix the sequence of elements. DynamicInformation nests a status wrapper
' and a ReturnInformation, which holds further status wrappers; Subscription nests a Validity,
' which nests a validity-status wrapper. The small classes whose names start with an underscore
' and end in Enum wrap one enum value as element text beside an optional _extendedValue attribute.
' Every property setter stores its value first and then raises PropertyChanged with the property's
' own name.
Option Strict On
Option Explicit On

Imports System
Imports System.CodeDom.Compiler
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Xml
Imports System.Xml.Serialization

Namespace BRARIVONorwayService
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>  _
    <System.SerializableAttribute()>  _
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://datex2.eu/schema/3/exchangeInformation")>  _
    Partial Public Class _InvalidityReasonEnum
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Optional extension text carried as the _extendedValue attribute; while it is Nothing,
        ''' XmlSerializer writes no attribute, so the element holds only the enum value.
        ''' </summary>
        Private _extendedValueField As String
        
        ''' <summary>
        ''' Enum carried as the element's text content. Being a value type, it starts at the enum's
        ''' zero value rather than Nothing, so a containing class omits a status by leaving the
        ''' whole wrapper Nothing.
        ''' </summary>
        Private valueField As InvalidityReasonEnum
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property _extendedValue() As String
            Get
                Return Me._extendedValueField
            End Get
            Set
                Me._extendedValueField = value
                ' Raised after the field is assigned and without comparing old and new values, so
                ' handlers run even when the same text is stored again; the literal must match the
                ' property name for bindings keyed on that name.
                Me.RaisePropertyChanged("_extendedValue")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As InvalidityReasonEnum
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
                ' Same notify-after-store order as _extendedValue; renaming Value requires
                ' changing this string too, since nothing ties the two together.
                Me.RaisePropertyChanged("Value")
            End Set
        End Property
        
        ''' <summary>
        ''' XmlSerializer maps only public properties and fields, so this event and its subscribers
        ''' never appear in the XML.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Protected so that other parts of this partial class, or subclasses, can announce changes
        ''' to members of their own.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' RaiseEvent does nothing when no handler is attached; otherwise a fresh
            ' PropertyChangedEventArgs is built on each call, with Me as sender so one handler can
            ' tell instances apart.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>  _
    <System.SerializableAttribute()>  _
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://datex2.eu/schema/3/exchangeInformation")>  _
    Partial Public Class _ExchangeReturnEnum
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Same attribute-plus-text layout as _InvalidityReasonEnum, here wrapping an
        ''' ExchangeReturnEnum used by ReturnInformation.returnStatus.
        ''' </summary>
        Private _extendedValueField As String
        
        ''' <summary>
        ''' The enum value serialized as text inside the returnStatus element.
        ''' </summary>
        Private valueField As ExchangeReturnEnum
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property _extendedValue() As String
            Get
                Return Me._extendedValueField
            End Get
            Set
                Me._extendedValueField = value
                ' Notification follows the store, so a handler that reads _extendedValue sees the
                ' new text.
                Me.RaisePropertyChanged("_extendedValue")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As ExchangeReturnEnum
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
                ' Fires on every set, whether or not the value is equal to the old one.
                Me.RaisePropertyChanged("Value")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Sender is this wrapper, not the ReturnInformation holding it; a change here does not
            ' raise returnStatus on the parent.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>  _
    <System.SerializableAttribute()>  _
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://datex2.eu/schema/3/exchangeInformation")>  _
    Partial Public Class ReturnInformation
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Element Order values run from 0 to 3 in this class and fix the child sequence written.
        ''' XmlSerializer requires an Order on every element member once any member has one, so a
        ''' new property needs its own number. The status is held in a wrapper so that an extended
        ''' value can travel with it; Nothing omits returnStatus.
        ''' </summary>
        Private returnStatusField As _ExchangeReturnEnum
        
        ''' <summary>
        ''' Free-text reason at Order 1; Nothing omits the element.
        ''' </summary>
        Private returnStatusReasonField As MultilingualString
        
        ''' <summary>
        ''' Serialized as repeated codedInvalidityReason elements with no enclosing element, because
        ''' the XmlElement attribute sits on an array property; Nothing or a zero-length array
        ''' yields no elements.
        ''' </summary>
        Private codedInvalidityReasonField() As _InvalidityReasonEnum
        
        ''' <summary>
        ''' Extension slot placed last, at Order 3, so any extension content follows the standard
        ''' elements.
        ''' </summary>
        Private _returnInformationExtensionField As _ExtensionType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property returnStatus() As _ExchangeReturnEnum
            Get
                Return Me.returnStatusField
            End Get
            Set
                Me.returnStatusField = value
                Me.RaisePropertyChanged("returnStatus")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property returnStatusReason() As MultilingualString
            Get
                Return Me.returnStatusReasonField
            End Get
            Set
                Me.returnStatusReasonField = value
                Me.RaisePropertyChanged("returnStatusReason")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("codedInvalidityReason", IsNullable:=true, Order:=2)>  _
        Public Property codedInvalidityReason() As _InvalidityReasonEnum()
            Get
                ' IsNullable makes a Nothing entry inside the array come out as an element marked
                ' xsi:nil instead of being skipped, so positions survive: an array of three with
                ' the middle entry Nothing writes three elements.
                Return Me.codedInvalidityReasonField
            End Get
            Set
                ' Stores the caller's array reference, so later edits to its entries show through
                ' this object but raise no PropertyChanged; only assigning a new array notifies.
                Me.codedInvalidityReasonField = value
                Me.RaisePropertyChanged("codedInvalidityReason")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property _returnInformationExtension() As _ExtensionType
            Get
                Return Me._returnInformationExtensionField
            End Get
            Set
                Me._returnInformationExtensionField = value
                Me.RaisePropertyChanged("_returnInformationExtension")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Raised with this ReturnInformation as sender; replacing a nested object notifies
            ' here, but changes inside that object notify only on that object.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>  _
    <System.SerializableAttribute()>  _
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://datex2.eu/schema/3/exchangeInformation")>  _
    Partial Public Class _ExchangeStatusEnum
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Extension text for the exchange status, written as an attribute only when it is not
        ''' Nothing.
        ''' </summary>
        Private _extendedValueField As String
        
        ''' <summary>
        ''' ExchangeStatusEnum value written as the text of the exchangeStatus element.
        ''' </summary>
        Private valueField As ExchangeStatusEnum
        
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
        Public Property Value() As ExchangeStatusEnum
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
                ' There is no equality check, so setting the same status again still notifies.
                Me.RaisePropertyChanged("Value")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Handlers receive this wrapper as sender; DynamicInformation does not relay the
            ' event.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>  _
    <System.SerializableAttribute()>  _
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://datex2.eu/schema/3/exchangeInformation")>  _
    Partial Public Class DynamicInformation
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Order 0. When this is left Nothing, no exchangeStatus element is written, and
        ''' exchangeStatusDescription becomes the first element if it is set.
        ''' </summary>
        Private exchangeStatusField As _ExchangeStatusEnum
        
        Private exchangeStatusDescriptionField As MultilingualString
        
        ''' <summary>
        ''' Boolean has no Nothing state, so it is paired with completedPaylodFieldSpecified to make
        ''' the element optional.
        ''' </summary>
        Private completedPaylodField As Boolean
        
        ''' <summary>
        ''' XmlSerializer finds the completedPaylodSpecified property by naming convention. While it
        ''' is False, the completedPaylod element is skipped on output, and on input it turns True
        ''' when that element is present. Setting completedPaylod to True while this flag stays
        ''' False sends no element.
        ''' </summary>
        Private completedPaylodFieldSpecified As Boolean
        
        ''' <summary>
        ''' Held as a String that is typed nonNegativeInteger for XML, so any numeric comparison or
        ''' increment of sequence numbers needs a parse by the caller.
        ''' </summary>
        Private messageSequencingNumberField As String
        
        ''' <summary>
        ''' Unlike completedPaylod, this has no Specified companion, so the element is always
        ''' written; if it is never set, it carries the default Date value.
        ''' </summary>
        Private messageGenerationTimestampField As Date
        
        ''' <summary>
        ''' Nested ReturnInformation at Order 5; Nothing omits the element and everything inside it.
        ''' </summary>
        Private returnInformationField As ReturnInformation
        
        ''' <summary>
        ''' Order 6; Nothing omits the element.
        ''' </summary>
        Private sessionInformationField As SessionInformation
        
        ''' <summary>
        ''' Extension slot, last at Order 7.
        ''' </summary>
        Private _dynamicInformationExtensionField As _ExtensionType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property exchangeStatus() As _ExchangeStatusEnum
            Get
                Return Me.exchangeStatusField
            End Get
            Set
                Me.exchangeStatusField = value
                Me.RaisePropertyChanged("exchangeStatus")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property exchangeStatusDescription() As MultilingualString
            Get
                Return Me.exchangeStatusDescriptionField
            End Get
            Set
                Me.exchangeStatusDescriptionField = value
                Me.RaisePropertyChanged("exchangeStatusDescription")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property completedPaylod() As Boolean
            Get
                Return Me.completedPaylodField
            End Get
            Set
                Me.completedPaylodField = value
                Me.RaisePropertyChanged("completedPaylod")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property completedPaylodSpecified() As Boolean
            Get
                Return Me.completedPaylodFieldSpecified
            End Get
            Set
                ' The flag has its own notification, so bindings can track whether the optional
                ' element will be sent, separately from the element's value.
                Me.completedPaylodFieldSpecified = value
                Me.RaisePropertyChanged("completedPaylodSpecified")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=3)>  _
        Public Property messageSequencingNumber() As String
            Get
                Return Me.messageSequencingNumberField
            End Get
            Set
                Me.messageSequencingNumberField = value
                ' Stores the string as given; the setter does no format check.
                Me.RaisePropertyChanged("messageSequencingNumber")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property messageGenerationTimestamp() As Date
            Get
                Return Me.messageGenerationTimestampField
            End Get
            Set
                Me.messageGenerationTimestampField = value
                ' Assigning a Date copies the value, so later changes to a caller's variable do
                ' not reach this field.
                Me.RaisePropertyChanged("messageGenerationTimestamp")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=5)>  _
        Public Property returnInformation() As ReturnInformation
            Get
                Return Me.returnInformationField
            End Get
            Set
                Me.returnInformationField = value
                Me.RaisePropertyChanged("returnInformation")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=6)>  _
        Public Property sessionInformation() As SessionInformation
            Get
                Return Me.sessionInformationField
            End Get
            Set
                Me.sessionInformationField = value
                Me.RaisePropertyChanged("sessionInformation")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=7)>  _
        Public Property _dynamicInformationExtension() As _ExtensionType
            Get
                Return Me._dynamicInformationExtensionField
            End Get
            Set
                Me._dynamicInformationExtensionField = value
                Me.RaisePropertyChanged("_dynamicInformationExtension")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Sender is this DynamicInformation; changes inside the nested ReturnInformation or
            ' wrapper objects raise only on those objects.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>  _
    <System.SerializableAttribute()>  _
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://datex2.eu/schema/3/exchangeInformation")>  _
    Partial Public Class Subscription
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Order values 0 through 6 set the child sequence in this class; Nothing here drops the
        ''' name element.
        ''' </summary>
        Private nameField As String
        
        ''' <summary>
        ''' The element name comes from the property, referenceID, while its content follows the
        ''' Reference type.
        ''' </summary>
        Private referenceIDField As Reference
        
        ''' <summary>
        ''' Date is a value type, so this is written only when subscriptionStartFieldSpecified is
        ''' True.
        ''' </summary>
        Private subscriptionStartField As Date
        
        Private subscriptionStartFieldSpecified As Boolean
        
        ''' <summary>
        ''' Start and end each have their own flag, so either bound can be sent alone. For example,
        ''' setting only subscriptionEnd and subscriptionEndSpecified = True writes one
        ''' subscriptionEnd element and no subscriptionStart.
        ''' </summary>
        Private subscriptionEndField As Date
        
        Private subscriptionEndFieldSpecified As Boolean
        
        ''' <summary>
        ''' String mapped to nonNegativeInteger, like messageSequencingNumber in DynamicInformation;
        ''' any numeric meaning or range is left to the code that fills it.
        ''' </summary>
        Private deliveyFrequencyField As String
        
        ''' <summary>
        ''' Validity is declared under the common namespace, unlike this class, so its child
        ''' elements carry that namespace while the validity element itself stays in Subscription's
        ''' namespace.
        ''' </summary>
        Private validityField As Validity
        
        Private _subscriptionExtensionField As _ExtensionType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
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
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property referenceID() As Reference
            Get
                Return Me.referenceIDField
            End Get
            Set
                Me.referenceIDField = value
                Me.RaisePropertyChanged("referenceID")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property subscriptionStart() As Date
            Get
                Return Me.subscriptionStartField
            End Get
            Set
                Me.subscriptionStartField = value
                ' Setting subscriptionStart does not set subscriptionStartSpecified; both are
                ' needed for the date to be written.
                Me.RaisePropertyChanged("subscriptionStart")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property subscriptionStartSpecified() As Boolean
            Get
                Return Me.subscriptionStartFieldSpecified
            End Get
            Set
                Me.subscriptionStartFieldSpecified = value
                Me.RaisePropertyChanged("subscriptionStartSpecified")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property subscriptionEnd() As Date
            Get
                Return Me.subscriptionEndField
            End Get
            Set
                Me.subscriptionEndField = value
                ' Same rule as subscriptionStart: the value alone is not sent unless
                ' subscriptionEndSpecified is also set.
                Me.RaisePropertyChanged("subscriptionEnd")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property subscriptionEndSpecified() As Boolean
            Get
                Return Me.subscriptionEndFieldSpecified
            End Get
            Set
                Me.subscriptionEndFieldSpecified = value
                Me.RaisePropertyChanged("subscriptionEndSpecified")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=4)>  _
        Public Property deliveyFrequency() As String
            Get
                Return Me.deliveyFrequencyField
            End Get
            Set
                Me.deliveyFrequencyField = value
                Me.RaisePropertyChanged("deliveyFrequency")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=5)>  _
        Public Property validity() As Validity
            Get
                Return Me.validityField
            End Get
            Set
                Me.validityField = value
                Me.RaisePropertyChanged("validity")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=6)>  _
        Public Property _subscriptionExtension() As _ExtensionType
            Get
                Return Me._subscriptionExtensionField
            End Get
            Set
                Me._subscriptionExtensionField = value
                Me.RaisePropertyChanged("_subscriptionExtension")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Sender is this Subscription; no ordering between start and end is checked here, so
            ' both dates are stored and sent as given.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>  _
    <System.SerializableAttribute()>  _
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://datex2.eu/schema/3/common")>  _
    Partial Public Class Validity
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Element Order values run from 0 to 3; the status wrapper comes first, and Nothing omits
        ''' it.
        ''' </summary>
        Private validityStatusField As _ValidityStatusEnum
        
        ''' <summary>
        ''' Written only when overrunningFieldSpecified is True; otherwise the element is absent
        ''' whatever this field holds.
        ''' </summary>
        Private overrunningField As Boolean
        
        ''' <summary>
        ''' Backs overrunningSpecified, which XmlSerializer reads on output and sets True on input
        ''' when an overrunning element appears.
        ''' </summary>
        Private overrunningFieldSpecified As Boolean
        
        ''' <summary>
        ''' Period element at Order 2; Nothing omits it.
        ''' </summary>
        Private validityTimeSpecificationField As OverallPeriod
        
        ''' <summary>
        ''' Extension slot at Order 3, after the standard elements.
        ''' </summary>
        Private _validityExtensionField As _ExtensionType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property validityStatus() As _ValidityStatusEnum
            Get
                Return Me.validityStatusField
            End Get
            Set
                Me.validityStatusField = value
                Me.RaisePropertyChanged("validityStatus")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property overrunning() As Boolean
            Get
                Return Me.overrunningField
            End Get
            Set
                Me.overrunningField = value
                ' Does not set overrunningSpecified; a caller sending either True or False must
                ' set both.
                Me.RaisePropertyChanged("overrunning")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property overrunningSpecified() As Boolean
            Get
                Return Me.overrunningFieldSpecified
            End Get
            Set
                Me.overrunningFieldSpecified = value
                Me.RaisePropertyChanged("overrunningSpecified")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property validityTimeSpecification() As OverallPeriod
            Get
                Return Me.validityTimeSpecificationField
            End Get
            Set
                Me.validityTimeSpecificationField = value
                Me.RaisePropertyChanged("validityTimeSpecification")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property _validityExtension() As _ExtensionType
            Get
                Return Me._validityExtensionField
            End Get
            Set
                Me._validityExtensionField = value
                Me.RaisePropertyChanged("_validityExtension")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Sender is this Validity; the owning Subscription is not notified of changes made
            ' here.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>  _
    <System.SerializableAttribute()>  _
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.DesignerCategoryAttribute("code")>  _
    <System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://datex2.eu/schema/3/common")>  _
    Partial Public Class _ValidityStatusEnum
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Wrapper in the common namespace, unlike the exchange-information wrappers above; the
        ''' attribute is written only when this text is not Nothing.
        ''' </summary>
        Private _extendedValueField As String
        
        ''' <summary>
        ''' ValidityStatusEnum value carried as the text of the validityStatus element.
        ''' </summary>
        Private valueField As ValidityStatusEnum
        
        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property _extendedValue() As String
            Get
                Return Me._extendedValueField
            End Get
            Set
                Me._extendedValueField = value
                ' Fires after storing, with the same unconditional behaviour as the other
                ' wrappers.
                Me.RaisePropertyChanged("_extendedValue")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As ValidityStatusEnum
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
            ' Handlers see this wrapper as sender. Validity.validityStatus does not raise when
            ' only the wrapper's content changes, because the reference it holds stays the same.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
End Namespace
