' Defines the XML-serializable object model for service requests and the feedback given on them:
' CISInformation is the root and holds arrays of ServiceFeedback and ServiceRequest. Each of those
' holds conditions, agents, references and small wrappers that pair an enum value with an
' extension string. XmlSerializer reads and writes every type through its public properties. The
' Order values fix the sequence of child elements, and attribute markers place id, version and
' _extendedValue as XML attributes. Each class keeps its state in private fields, and every setter
' raises PropertyChanged through that class's own RaisePropertyChanged. No type validates or
' cross-checks its members, so any mix of set and unset values is accepted.
Imports System.Xml.Serialization


Namespace BRARIVONorwayService

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/cisInformation")> _
    Public Class ServiceRequestCondition
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' A condition has an optional free-text description plus three separate lists that
        ''' identify conditions: by external id string, by Reference, or by VersionedReference.
        ''' Nothing here requires any of them to be filled. A field left as Nothing is simply left
        ''' out of the written XML.
        ''' </summary>
        Private conditionDescriptionField As MultilingualString

        ''' <summary>
        ''' The array is written as repeated sibling externalIdCondition elements with no wrapper
        ''' element. Because IsNullable is True, a Nothing entry inside the array is written as an
        ''' empty element marked xsi:nil. A Nothing array writes no element at all.
        ''' </summary>
        Private externalIdConditionField As String()

        Private referencedConditionField As Reference()

        Private versionReferencedConditionField As VersionedReference()

        ''' <summary>
        ''' The Order values 0 to 4 put this extension element last within the condition.
        ''' XmlSerializer rejects a type in which only some element members carry an Order, so a
        ''' property added here needs one too.
        ''' </summary>
        Private _serviceRequestConditionExtensionField As _ExtensionType

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)> _
        Public Property conditionDescription() As MultilingualString
            Get
                Return Me.conditionDescriptionField
            End Get
            Set(value As MultilingualString)
                ' The field is assigned before the event fires, so a handler that reads the
                ' property back sees the new value.
                Me.conditionDescriptionField = value
                ' The event is raised on every assignment, even when the new value equals the old
                ' one, because no comparison is made first.
                Me.RaisePropertyChanged("conditionDescription")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("externalIdCondition", IsNullable:=True, Order:=1)> _
        Public Property externalIdCondition() As String()
            Get
                Return Me.externalIdConditionField
            End Get
            Set(value As String())
                ' Assigning replaces the whole array reference. Changing an element of the array
                ' in place raises no event, since only this setter calls RaisePropertyChanged.
                Me.externalIdConditionField = value
                Me.RaisePropertyChanged("externalIdCondition")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("referencedCondition", IsNullable:=True, Order:=2)> _
        Public Property referencedCondition() As Reference()
            Get
                Return Me.referencedConditionField
            End Get
            Set(value As Reference())
                Me.referencedConditionField = value
                ' The string passed here must match the property name exactly, because binding
                ' clients match changes by that name. Renaming the property without changing this
                ' string would silently stop their updates.
                Me.RaisePropertyChanged("referencedCondition")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("versionReferencedCondition", IsNullable:=True, Order:=3)> _
        Public Property versionReferencedCondition() As VersionedReference()
            Get
                Return Me.versionReferencedConditionField
            End Get
            Set(value As VersionedReference())
                Me.versionReferencedConditionField = value
                Me.RaisePropertyChanged("versionReferencedCondition")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)> _
        Public Property _serviceRequestConditionExtension() As _ExtensionType
            Get
                Return Me._serviceRequestConditionExtensionField
            End Get
            Set(value As _ExtensionType)
                Me._serviceRequestConditionExtensionField = value
                Me.RaisePropertyChanged("_serviceRequestConditionExtension")
            End Set
        End Property

        ''' <summary>
        ''' Declaring the event gives the class the implicit PropertyChangedEvent delegate field
        ''' that RaisePropertyChanged reads.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Protected, so a derived class can raise the event for its own members. Each class in
        ''' this file has its own copy, because none of them shares a base type.
        ''' </summary>
        Protected Sub RaisePropertyChanged(propertyName As String)
            ' Copying the delegate into a local first means that a handler removed on another
            ' thread between the check and the call cannot turn the call into a null invocation.
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            ' Is binds tighter than Not, so this reads as "not (propertyChanged Is Nothing)". The
            ' call is made only when at least one handler is attached.
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If

        End Sub

    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/cisInformation")> _
    Public Class _ServiceActionEnum
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' Pairs an action value with an optional extension string. The enum value is written as
        ''' the element's text and _extendedValue as an attribute, giving one element such as
        ''' requestedAction. When _extendedValue is Nothing, the attribute is omitted.
        ''' </summary>
        Private _extendedValueField As String

        ''' <summary>
        ''' Value is a non-nullable enum, so a freshly created wrapper still writes the enum's zero
        ''' value as its text. On reading, text that does not match a defined enum name makes
        ''' XmlSerializer throw.
        ''' </summary>
        Private valueField As ServiceActionEnum

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property _extendedValue() As String
            Get
                Return Me._extendedValueField
            End Get
            Set(value As String)
                Me._extendedValueField = value
                Me.RaisePropertyChanged("_extendedValue")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlTextAttribute()> _
        Public Property Value() As ServiceActionEnum
            Get
                Return Me.valueField
            End Get
            Set(value As ServiceActionEnum)
                Me.valueField = value
                Me.RaisePropertyChanged("Value")
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub

    End Class


    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/cisInformation")> _
    Public Class _PredefinedServiceEnum
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' Same layout as _ServiceActionEnum, but for the predefined service type used by
        ''' ServiceRequest.predefinedService. The extension string goes into an attribute and the
        ''' enum value into the element text.
        ''' </summary>
        Private _extendedValueField As String

        ''' <summary>
        ''' An unset value is written as the enum's zero value, not left out, because only a Nothing
        ''' wrapper removes the element.
        ''' </summary>
        Private valueField As PredefinedServiceEnum

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property _extendedValue() As String
            Get
                Return Me._extendedValueField
            End Get
            Set(value As String)
                Me._extendedValueField = value
                Me.RaisePropertyChanged("_extendedValue")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlTextAttribute()> _
        Public Property Value() As PredefinedServiceEnum
            Get
                Return Me.valueField
            End Get
            Set(value As PredefinedServiceEnum)
                Me.valueField = value
                Me.RaisePropertyChanged("Value")
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub

    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/cisInformation")> _
    Public Class ServiceRequest
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' A request states which element to process, which service and action are asked for, when
        ''' it was created and versioned, and who asks whom. The 14 child elements are written in
        ''' Order 0 to 13, followed by the id and version attributes on the request element itself.
        ''' The element to process can be given either as a Reference or as a VersionedReference.
        ''' Both are kept and written if set, and nothing here chooses between them.
        ''' </summary>
        Private elementToProcessReferenceField As Reference

        Private elementToProcessVersionedReferenceField As VersionedReference

        Private expiryTimeField As VersionedReference

        Private externalReferenceField As String

        ''' <summary>
        ''' A named service outside the predefined list sits beside predefinedService. Both may be
        ''' set or both left empty, and each non-Nothing one is written.
        ''' </summary>
        Private notPredefinedServiceNameField As String

        Private predefinedServiceField As _PredefinedServiceEnum

        Private requestedActionField As _ServiceActionEnum

        ''' <summary>
        ''' Date is a value type with no companion Specified member here, so both time elements are
        ''' always written. If never assigned, they carry Date's default value in xs:dateTime form.
        ''' </summary>
        Private servicerRequestCreationTimeField As Date

        Private servicerRequestVersionTimeField As Date

        Private customServiceParameterField As String

        Private serviceRequesterField As Agent

        ''' <summary>
        ''' Unlike the single serviceRequester, providers form an array written as repeated
        ''' serviceProvider elements with no wrapper. A Nothing array writes none.
        ''' </summary>
        Private serviceProviderField As Agent()

        Private serviceRequestConditionField As ServiceRequestCondition

        Private _serviceRequestExtensionField As _ExtensionType

        ''' <summary>
        ''' id and version are XML attributes rather than elements, so they take no part in the
        ''' Order sequence. A Nothing string leaves its attribute out.
        ''' </summary>
        Private idField As String

        Private versionField As String

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)> _
        Public Property elementToProcessReference() As Reference
            Get
                Return Me.elementToProcessReferenceField
            End Get
            Set(value As Reference)
                Me.elementToProcessReferenceField = value
                Me.RaisePropertyChanged("elementToProcessReference")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)> _
        Public Property elementToProcessVersionedReference() As VersionedReference
            Get
                Return Me.elementToProcessVersionedReferenceField
            End Get
            Set(value As VersionedReference)
                Me.elementToProcessVersionedReferenceField = value
                Me.RaisePropertyChanged("elementToProcessVersionedReference")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)> _
        Public Property expiryTime() As VersionedReference
            Get
                Return Me.expiryTimeField
            End Get
            Set(value As VersionedReference)
                Me.expiryTimeField = value
                Me.RaisePropertyChanged("expiryTime")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)> _
        Public Property externalReference() As String
            Get
                Return Me.externalReferenceField
            End Get
            Set(value As String)
                Me.externalReferenceField = value
                Me.RaisePropertyChanged("externalReference")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)> _
        Public Property notPredefinedServiceName() As String
            Get
                Return Me.notPredefinedServiceNameField
            End Get
            Set(value As String)
                Me.notPredefinedServiceNameField = value
                Me.RaisePropertyChanged("notPredefinedServiceName")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=5)> _
        Public Property predefinedService() As _PredefinedServiceEnum
            Get
                Return Me.predefinedServiceField
            End Get
            Set(value As _PredefinedServiceEnum)
                Me.predefinedServiceField = value
                Me.RaisePropertyChanged("predefinedService")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=6)> _
        Public Property requestedAction() As _ServiceActionEnum
            Get
                Return Me.requestedActionField
            End Get
            Set(value As _ServiceActionEnum)
                Me.requestedActionField = value
                ' Assigning a new wrapper raises the event here, but later changes made directly
                ' to that wrapper raise only the wrapper's own PropertyChanged, not this one.
                Me.RaisePropertyChanged("requestedAction")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=7)> _
        Public Property servicerRequestCreationTime() As Date
            Get
                Return Me.servicerRequestCreationTimeField
            End Get
            Set(value As Date)
                Me.servicerRequestCreationTimeField = value
                ' Every assignment raises the event, including a reset to the same timestamp.
                Me.RaisePropertyChanged("servicerRequestCreationTime")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=8)> _
        Public Property servicerRequestVersionTime() As Date
            Get
                Return Me.servicerRequestVersionTimeField
            End Get
            Set(value As Date)
                Me.servicerRequestVersionTimeField = value
                Me.RaisePropertyChanged("servicerRequestVersionTime")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=9)> _
        Public Property customServiceParameter() As String
            Get
                Return Me.customServiceParameterField
            End Get
            Set(value As String)
                Me.customServiceParameterField = value
                Me.RaisePropertyChanged("customServiceParameter")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=10)> _
        Public Property serviceRequester() As Agent
            Get
                Return Me.serviceRequesterField
            End Get
            Set(value As Agent)
                Me.serviceRequesterField = value
                Me.RaisePropertyChanged("serviceRequester")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("serviceProvider", Order:=11)> _
        Public Property serviceProvider() As Agent()
            Get
                Return Me.serviceProviderField
            End Get
            Set(value As Agent())
                Me.serviceProviderField = value
                ' The event reports the array swap only. Listeners see no notice when providers
                ' inside the existing array are replaced.
                Me.RaisePropertyChanged("serviceProvider")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=12)> _
        Public Property serviceRequestCondition() As ServiceRequestCondition
            Get
                Return Me.serviceRequestConditionField
            End Get
            Set(value As ServiceRequestCondition)
                Me.serviceRequestConditionField = value
                Me.RaisePropertyChanged("serviceRequestCondition")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=13)> _
        Public Property _serviceRequestExtension() As _ExtensionType
            Get
                Return Me._serviceRequestExtensionField
            End Get
            Set(value As _ExtensionType)
                Me._serviceRequestExtensionField = value
                Me.RaisePropertyChanged("_serviceRequestExtension")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property id() As String
            Get
                Return Me.idField
            End Get
            Set(value As String)
                Me.idField = value
                Me.RaisePropertyChanged("id")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property version() As String
            Get
                Return Me.versionField
            End Get
            Set(value As String)
                Me.versionField = value
                Me.RaisePropertyChanged("version")
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub

    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/cisInformation")> _
    Public Class _ServiceActionStatusEnum
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' Wraps the status enum reported in ServiceFeedback.serviceRequestStatus. The value is
        ''' written as element text, with the optional _extendedValue written as an attribute.
        ''' </summary>
        Private _extendedValueField As String

        ''' <summary>
        ''' A non-nullable enum, so a status wrapper that exists always writes a value, the enum's
        ''' zero value if none was set.
        ''' </summary>
        Private valueField As ServiceActionStatusEnum

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property _extendedValue() As String
            Get
                Return Me._extendedValueField
            End Get
            Set(value As String)
                Me._extendedValueField = value
                Me.RaisePropertyChanged("_extendedValue")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlTextAttribute()> _
        Public Property Value() As ServiceActionStatusEnum
            Get
                Return Me.valueField
            End Get
            Set(value As ServiceActionStatusEnum)
                Me.valueField = value
                Me.RaisePropertyChanged("Value")
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub

    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/cisInformation")> _
    Public Class ServiceFeedback
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' One provider's answer to a request: a status, an optional multilingual reason, and the
        ''' provider itself. The request it answers is named only through serviceRequestReference.
        ''' No code here resolves that reference against the ServiceRequest array held by
        ''' CISInformation.
        ''' </summary>
        Private serviceRequestFeedbackReasonField As MultilingualString

        Private serviceRequestStatusField As _ServiceActionStatusEnum

        Private serviceRequestReferenceField As VersionedReference

        ''' <summary>
        ''' A single Agent here, whereas ServiceRequest keeps an array of providers. Each feedback
        ''' entry therefore speaks for one provider.
        ''' </summary>
        Private serviceProviderField As Agent

        Private _serviceFeedbackExtensionField As _ExtensionType

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)> _
        Public Property serviceRequestFeedbackReason() As MultilingualString
            Get
                Return Me.serviceRequestFeedbackReasonField
            End Get
            Set(value As MultilingualString)
                Me.serviceRequestFeedbackReasonField = value
                Me.RaisePropertyChanged("serviceRequestFeedbackReason")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)> _
        Public Property serviceRequestStatus() As _ServiceActionStatusEnum
            Get
                Return Me.serviceRequestStatusField
            End Get
            Set(value As _ServiceActionStatusEnum)
                Me.serviceRequestStatusField = value
                ' Set after the field, like every setter here, so handlers read the new status.
                Me.RaisePropertyChanged("serviceRequestStatus")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)> _
        Public Property serviceRequestReference() As VersionedReference
            Get
                Return Me.serviceRequestReferenceField
            End Get
            Set(value As VersionedReference)
                Me.serviceRequestReferenceField = value
                Me.RaisePropertyChanged("serviceRequestReference")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)> _
        Public Property serviceProvider() As Agent
            Get
                Return Me.serviceProviderField
            End Get
            Set(value As Agent)
                Me.serviceProviderField = value
                Me.RaisePropertyChanged("serviceProvider")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)> _
        Public Property _serviceFeedbackExtension() As _ExtensionType
            Get
                Return Me._serviceFeedbackExtensionField
            End Get
            Set(value As _ExtensionType)
                Me._serviceFeedbackExtensionField = value
                Me.RaisePropertyChanged("_serviceFeedbackExtension")
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub

    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/cisInformation")> _
    Public Class CISInformation
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' The root element. serviceFeedback has Order 0 and serviceRequest has Order 1, so on
        ''' output all feedback elements come before all request elements, whatever order they were
        ''' assigned in.
        ''' </summary>
        Private serviceFeedbackField As ServiceFeedback()

        ''' <summary>
        ''' As with serviceFeedback, IsNullable True writes a Nothing array entry as a nil
        ''' serviceRequest element, while a Nothing array writes none.
        ''' </summary>
        Private serviceRequestField As ServiceRequest()

        Private _cisInformationExtensionField As _ExtensionType

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("serviceFeedback", IsNullable:=True, Order:=0)> _
        Public Property serviceFeedback() As ServiceFeedback()
            Get
                Return Me.serviceFeedbackField
            End Get
            Set(value As ServiceFeedback())
                Me.serviceFeedbackField = value
                Me.RaisePropertyChanged("serviceFeedback")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("serviceRequest", IsNullable:=True, Order:=1)> _
        Public Property serviceRequest() As ServiceRequest()
            Get
                Return Me.serviceRequestField
            End Get
            Set(value As ServiceRequest())
                Me.serviceRequestField = value
                ' Replacing the array raises one event for the whole collection, regardless of how
                ' many requests it holds.
                Me.RaisePropertyChanged("serviceRequest")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)> _
        Public Property _cisInformationExtension() As _ExtensionType
            Get
                Return Me._cisInformationExtensionField
            End Get
            Set(value As _ExtensionType)
                Me._cisInformationExtensionField = value
                Me.RaisePropertyChanged("_cisInformationExtension")
            End Set
        End Property

        ''' <summary>
        ''' Subscribers attached to this root hear only about its three properties, not about
        ''' changes inside the feedback or request objects.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                ' The sender is this instance and the argument carries the property name that the
                ' caller passed in.
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If

        End Sub

    End Class

End Namespace
