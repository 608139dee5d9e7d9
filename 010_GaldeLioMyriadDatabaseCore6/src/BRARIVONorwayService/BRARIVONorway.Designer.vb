Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace BRARIVONorwayService
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation")>  _
    Public Class _CauseTypeEnum
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private _extendedValueField As String
        
        Private valueField As CauseTypeEnum
        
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
        Public Property Value() As CauseTypeEnum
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
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation")>  _
    Public Class Cause
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private causeDescriptionField As MultilingualString
        
        Private causeTypeField As _CauseTypeEnum
        
        Private detailedCauseTypeField As DetailedCauseType
        
        Private managedCauseField As SituationRecordReference
        
        Private _causeExtensionField As _ExtensionType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property causeDescription() As MultilingualString
            Get
                Return Me.causeDescriptionField
            End Get
            Set
                Me.causeDescriptionField = value
                Me.RaisePropertyChanged("causeDescription")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property causeType() As _CauseTypeEnum
            Get
                Return Me.causeTypeField
            End Get
            Set
                Me.causeTypeField = value
                Me.RaisePropertyChanged("causeType")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property detailedCauseType() As DetailedCauseType
            Get
                Return Me.detailedCauseTypeField
            End Get
            Set
                Me.detailedCauseTypeField = value
                Me.RaisePropertyChanged("detailedCauseType")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property managedCause() As SituationRecordReference
            Get
                Return Me.managedCauseField
            End Get
            Set
                Me.managedCauseField = value
                Me.RaisePropertyChanged("managedCause")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property _causeExtension() As _ExtensionType
            Get
                Return Me._causeExtensionField
            End Get
            Set
                Me._causeExtensionField = value
                Me.RaisePropertyChanged("_causeExtension")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation")>  _
    Public Class _DelaysTypeEnum
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private _extendedValueField As String
        
        Private valueField As DelaysTypeEnum
        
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
        Public Property Value() As DelaysTypeEnum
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
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation")>  _
    Public Class _DelayBandEnum
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private _extendedValueField As String
        
        Private valueField As DelayBandEnum
        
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
        Public Property Value() As DelayBandEnum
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
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation")>  _
    Public Class Delays
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private delayBandField As _DelayBandEnum
        
        Private delaysTypeField As _DelaysTypeEnum
        
        Private delayTimeValueField As Single
        
        Private delayTimeValueFieldSpecified As Boolean
        
        Private _delaysExtensionField As _ExtensionType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property delayBand() As _DelayBandEnum
            Get
                Return Me.delayBandField
            End Get
            Set
                Me.delayBandField = value
                Me.RaisePropertyChanged("delayBand")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property delaysType() As _DelaysTypeEnum
            Get
                Return Me.delaysTypeField
            End Get
            Set
                Me.delaysTypeField = value
                Me.RaisePropertyChanged("delaysType")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property delayTimeValue() As Single
            Get
                Return Me.delayTimeValueField
            End Get
            Set
                Me.delayTimeValueField = value
                Me.RaisePropertyChanged("delayTimeValue")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property delayTimeValueSpecified() As Boolean
            Get
                Return Me.delayTimeValueFieldSpecified
            End Get
            Set
                Me.delayTimeValueFieldSpecified = value
                Me.RaisePropertyChanged("delayTimeValueSpecified")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property _delaysExtension() As _ExtensionType
            Get
                Return Me._delaysExtensionField
            End Get
            Set
                Me._delaysExtensionField = value
                Me.RaisePropertyChanged("_delaysExtension")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation")>  _
    Public Class Impact
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private capacityRemainingField As Single
        
        Private capacityRemainingFieldSpecified As Boolean
        
        Private numberOfLanesRestrictedField As String
        
        Private numberOfOperationalLanesField As String
        
        Private residualLaneWidthField As Single
        
        Private residualLaneWidthFieldSpecified As Boolean
        
        Private residualRoadWidthField As Single
        
        Private residualRoadWidthFieldSpecified As Boolean
        
        Private delaysField As Delays
        
        Private _impactExtensionField As _ExtensionType
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property capacityRemaining() As Single
            Get
                Return Me.capacityRemainingField
            End Get
            Set
                Me.capacityRemainingField = value
                Me.RaisePropertyChanged("capacityRemaining")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property capacityRemainingSpecified() As Boolean
            Get
                Return Me.capacityRemainingFieldSpecified
            End Get
            Set
                Me.capacityRemainingFieldSpecified = value
                Me.RaisePropertyChanged("capacityRemainingSpecified")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=1)>  _
        Public Property numberOfLanesRestricted() As String
            Get
                Return Me.numberOfLanesRestrictedField
            End Get
            Set
                Me.numberOfLanesRestrictedField = value
                Me.RaisePropertyChanged("numberOfLanesRestricted")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=2)>  _
        Public Property numberOfOperationalLanes() As String
            Get
                Return Me.numberOfOperationalLanesField
            End Get
            Set
                Me.numberOfOperationalLanesField = value
                Me.RaisePropertyChanged("numberOfOperationalLanes")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property residualLaneWidth() As Single
            Get
                Return Me.residualLaneWidthField
            End Get
            Set
                Me.residualLaneWidthField = value
                Me.RaisePropertyChanged("residualLaneWidth")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property residualLaneWidthSpecified() As Boolean
            Get
                Return Me.residualLaneWidthFieldSpecified
            End Get
            Set
                Me.residualLaneWidthFieldSpecified = value
                Me.RaisePropertyChanged("residualLaneWidthSpecified")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property residualRoadWidth() As Single
            Get
                Return Me.residualRoadWidthField
            End Get
            Set
                Me.residualRoadWidthField = value
                Me.RaisePropertyChanged("residualRoadWidth")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property residualRoadWidthSpecified() As Boolean
            Get
                Return Me.residualRoadWidthFieldSpecified
            End Get
            Set
                Me.residualRoadWidthFieldSpecified = value
                Me.RaisePropertyChanged("residualRoadWidthSpecified")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=5)>  _
        Public Property delays() As Delays
            Get
                Return Me.delaysField
            End Get
            Set
                Me.delaysField = value
                Me.RaisePropertyChanged("delays")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=6)>  _
        Public Property _impactExtension() As _ExtensionType
            Get
                Return Me._impactExtensionField
            End Get
            Set
                Me._impactExtensionField = value
                Me.RaisePropertyChanged("_impactExtension")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/situation")>  _
    Public Class _ProbabilityOfOccurrenceEnum
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private _extendedValueField As String
        
        Private valueField As ProbabilityOfOccurrenceEnum
        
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
        Public Property Value() As ProbabilityOfOccurrenceEnum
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
    
End Namespace
