Option Strict On
Option Explicit On


Namespace BRARIVONorwayService
<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
 System.Diagnostics.DebuggerStepThrough(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/roadTrafficData")>  _
Partial Public Class _PhysicalQuantityFaultEnum
    Inherits Object
    Implements System.ComponentModel.INotifyPropertyChanged
    
    Private _extendedValueField As String
    
    Private valueField As PhysicalQuantityFaultEnum
    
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
    Public Property Value() As PhysicalQuantityFaultEnum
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
        Dim handler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
        If (Not (handler) Is Nothing) Then
            handler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class

<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
 System.Diagnostics.DebuggerStepThrough(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(PhysicalQuantityFault)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(VmsFault)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(VmsControllerFault)),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>  _
Partial Public Class Fault
    Inherits Object
    Implements System.ComponentModel.INotifyPropertyChanged
    
    Private faultIdentifierField As String
    
    Private faultDescriptionField As MultilingualString
    
    Private faultCreationTimeField As Date
    
    Private faultCreationTimeFieldSpecified As Boolean
    
    Private faultLastUpdateTimeField As Date
    
    Private faultImpactSeverityField As _FaultSeverityEnum
    
    Private faultUrgencyToRectifyField As _FaultUrgencyEnum
    
    Private manufacturerFaultCodeField As String
    
    Private _faultExtensionField As _ExtensionType
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
    Public Property faultIdentifier() As String
        Get
            Return Me.faultIdentifierField
        End Get
        Set
            Me.faultIdentifierField = value
            Me.RaisePropertyChanged("faultIdentifier")
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
    Public Property faultDescription() As MultilingualString
        Get
            Return Me.faultDescriptionField
        End Get
        Set
            Me.faultDescriptionField = value
            Me.RaisePropertyChanged("faultDescription")
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
    Public Property faultCreationTime() As Date
        Get
            Return Me.faultCreationTimeField
        End Get
        Set
            Me.faultCreationTimeField = value
            Me.RaisePropertyChanged("faultCreationTime")
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property faultCreationTimeSpecified() As Boolean
        Get
            Return Me.faultCreationTimeFieldSpecified
        End Get
        Set
            Me.faultCreationTimeFieldSpecified = value
            Me.RaisePropertyChanged("faultCreationTimeSpecified")
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
    Public Property faultLastUpdateTime() As Date
        Get
            Return Me.faultLastUpdateTimeField
        End Get
        Set
            Me.faultLastUpdateTimeField = value
            Me.RaisePropertyChanged("faultLastUpdateTime")
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
    Public Property faultImpactSeverity() As _FaultSeverityEnum
        Get
            Return Me.faultImpactSeverityField
        End Get
        Set
            Me.faultImpactSeverityField = value
            Me.RaisePropertyChanged("faultImpactSeverity")
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Order:=5)>  _
    Public Property faultUrgencyToRectify() As _FaultUrgencyEnum
        Get
            Return Me.faultUrgencyToRectifyField
        End Get
        Set
            Me.faultUrgencyToRectifyField = value
            Me.RaisePropertyChanged("faultUrgencyToRectify")
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Order:=6)>  _
    Public Property manufacturerFaultCode() As String
        Get
            Return Me.manufacturerFaultCodeField
        End Get
        Set
            Me.manufacturerFaultCodeField = value
            Me.RaisePropertyChanged("manufacturerFaultCode")
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Order:=7)>  _
    Public Property _faultExtension() As _ExtensionType
        Get
            Return Me._faultExtensionField
        End Get
        Set
            Me._faultExtensionField = value
            Me.RaisePropertyChanged("_faultExtension")
        End Set
    End Property
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Sub RaisePropertyChanged(ByVal propertyName As String)
        Dim handler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
        If (Not (handler) Is Nothing) Then
            handler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class

<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
 System.Diagnostics.DebuggerStepThrough(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>  _
Partial Public Class _FaultSeverityEnum
    Inherits Object
    Implements System.ComponentModel.INotifyPropertyChanged
    
    Private _extendedValueField As String
    
    Private valueField As FaultSeverityEnum
    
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
    Public Property Value() As FaultSeverityEnum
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
        Dim handler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
        If (Not (handler) Is Nothing) Then
            handler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class

<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
 System.Diagnostics.DebuggerStepThrough(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>  _
Partial Public Class _FaultUrgencyEnum
    Inherits Object
    Implements System.ComponentModel.INotifyPropertyChanged
    
    Private _extendedValueField As String
    
    Private valueField As FaultUrgencyEnum
    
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
    Public Property Value() As FaultUrgencyEnum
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
        Dim handler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
        If (Not (handler) Is Nothing) Then
            handler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class

<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
 System.Diagnostics.DebuggerStepThrough(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/vms")>  _
Partial Public Class VmsFault
    Inherits Fault
    
    Private vmsFaultField As _VmsFaultEnum
    
    Private _vmsFaultExtensionField As _ExtensionType
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
    Public Property vmsFault() As _VmsFaultEnum
        Get
            Return Me.vmsFaultField
        End Get
        Set
            Me.vmsFaultField = value
            Me.RaisePropertyChanged("vmsFault")
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
    Public Property _vmsFaultExtension() As _ExtensionType
        Get
            Return Me._vmsFaultExtensionField
        End Get
        Set
            Me._vmsFaultExtensionField = value
            Me.RaisePropertyChanged("_vmsFaultExtension")
        End Set
    End Property
End Class

<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
 System.Diagnostics.DebuggerStepThrough(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/vms")>  _
Partial Public Class _VmsFaultEnum
    Inherits Object
    Implements System.ComponentModel.INotifyPropertyChanged
    
    Private _extendedValueField As String
    
    Private valueField As VmsFaultEnum
    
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
    Public Property Value() As VmsFaultEnum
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
        Dim handler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
        If (Not (handler) Is Nothing) Then
            handler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class

<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
 System.Diagnostics.DebuggerStepThrough(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/vms")>  _
Partial Public Class VmsControllerFault
    Inherits Fault
    
    Private vmsControllerFaultField As _VmsControllerFaultEnum
    
    Private _vmsControllerFaultExtensionField As _ExtensionType
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
    Public Property vmsControllerFault() As _VmsControllerFaultEnum
        Get
            Return Me.vmsControllerFaultField
        End Get
        Set
            Me.vmsControllerFaultField = value
            Me.RaisePropertyChanged("vmsControllerFault")
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
    Public Property _vmsControllerFaultExtension() As _ExtensionType
        Get
            Return Me._vmsControllerFaultExtensionField
        End Get
        Set
            Me._vmsControllerFaultExtensionField = value
            Me.RaisePropertyChanged("_vmsControllerFaultExtension")
        End Set
    End Property
End Class

<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
 System.Diagnostics.DebuggerStepThrough(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/vms")>  _
Partial Public Class _VmsControllerFaultEnum
    Inherits Object
    Implements System.ComponentModel.INotifyPropertyChanged
    
    Private _extendedValueField As String
    
    Private valueField As VmsControllerFaultEnum
    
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
    Public Property Value() As VmsControllerFaultEnum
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
        Dim handler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
        If (Not (handler) Is Nothing) Then
            handler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class

<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
 System.Diagnostics.DebuggerStepThrough(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>  _
Partial Public Class Source
    Inherits Object
    Implements System.ComponentModel.INotifyPropertyChanged
    
    Private sourceCountryField As String
    
    Private sourceIdentificationField As String
    
    Private sourceNameField As MultilingualString
    
    Private sourceTypeField As _SourceTypeEnum
    
    Private reliableField As Boolean
    
    Private reliableFieldSpecified As Boolean
    
    Private _sourceExtensionField As _ExtensionType
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
    Public Property sourceCountry() As String
        Get
            Return Me.sourceCountryField
        End Get
        Set
            Me.sourceCountryField = value
            Me.RaisePropertyChanged("sourceCountry")
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
    Public Property sourceIdentification() As String
        Get
            Return Me.sourceIdentificationField
        End Get
        Set
            Me.sourceIdentificationField = value
            Me.RaisePropertyChanged("sourceIdentification")
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
    Public Property sourceName() As MultilingualString
        Get
            Return Me.sourceNameField
        End Get
        Set
            Me.sourceNameField = value
            Me.RaisePropertyChanged("sourceName")
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
    Public Property sourceType() As _SourceTypeEnum
        Get
            Return Me.sourceTypeField
        End Get
        Set
            Me.sourceTypeField = value
            Me.RaisePropertyChanged("sourceType")
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
    Public Property reliable() As Boolean
        Get
            Return Me.reliableField
        End Get
        Set
            Me.reliableField = value
            Me.RaisePropertyChanged("reliable")
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property reliableSpecified() As Boolean
        Get
            Return Me.reliableFieldSpecified
        End Get
        Set
            Me.reliableFieldSpecified = value
            Me.RaisePropertyChanged("reliableSpecified")
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Order:=5)>  _
    Public Property _sourceExtension() As _ExtensionType
        Get
            Return Me._sourceExtensionField
        End Get
        Set
            Me._sourceExtensionField = value
            Me.RaisePropertyChanged("_sourceExtension")
        End Set
    End Property
    
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    
    Protected Sub RaisePropertyChanged(ByVal propertyName As String)
        Dim handler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
        If (Not (handler) Is Nothing) Then
            handler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class

<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
 System.Diagnostics.DebuggerStepThrough(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>  _
Partial Public Class _SourceTypeEnum
    Inherits Object
    Implements System.ComponentModel.INotifyPropertyChanged
    
    Private _extendedValueField As String
    
    Private valueField As SourceTypeEnum
    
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
    Public Property Value() As SourceTypeEnum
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
        Dim handler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
        If (Not (handler) Is Nothing) Then
            handler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End If
    End Sub
End Class

'''<remarks/>
<System.SerializableAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
 System.Diagnostics.DebuggerStepThrough(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/roadTrafficData")>  _
Partial Public Class TimeProfiledPhysicalQuantity
    Inherits PhysicalQuantity
    
    Private basicDataField() As BasicData
    
    Private _timeProfiledPhysicalQuantityExtensionField As _ExtensionType
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("basicData", IsNullable:=true, Order:=0)>  _
    Public Property basicData() As BasicData()
        Get
            Return Me.basicDataField
        End Get
        Set
            Me.basicDataField = value
            Me.RaisePropertyChanged("basicData")
        End Set
    End Property
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
    Public Property _timeProfiledPhysicalQuantityExtension() As _ExtensionType
        Get
            Return Me._timeProfiledPhysicalQuantityExtensionField
        End Get
        Set
            Me._timeProfiledPhysicalQuantityExtensionField = value
            Me.RaisePropertyChanged("_timeProfiledPhysicalQuantityExtension")
        End Set
    End Property
End Class

End Namespace
