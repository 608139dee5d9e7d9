' Defines XML-serializable data classes for variable message sign settings in the DATEX II version
' 3 vms namespace, which XmlSerializer reads and writes through their public properties.
' _VmsStatusMessageIndexVmsMessage pairs a VmsMessage with an integer index attribute. Each
' VmsMessage carries indexed _VmsMessageDisplayAreaIndexDisplayAreaSettings wrappers, whose
' DisplayAreaSettings slot can hold a PictogramDisplay or a MultiPageDisplay, since both derive
' from DisplayAreaSettings. Enum wrapper classes put an enum value in the element text next to an
' optional _extendedValue attribute. Every setter stores its field and then raises PropertyChanged
' with the property's name, and optional value-type members are written only when their companion
' Specified flag is True.
Imports System.ComponentModel

Namespace BRARIVONorwayService

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>
    <System.SerializableAttribute()>
    <System.Diagnostics.DebuggerStepThroughAttribute()>
    <System.ComponentModel.DesignerCategoryAttribute("code")>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/vms")>
    Partial Public Class PictogramDisplay
        Inherits DisplayAreaSettings

        ''' <summary>
        ''' Backing value for isPrimaryPictogram. A Boolean cannot be Nothing, so whether the
        ''' element appears in the XML is decided by the separate Specified flag below, not by this
        ''' value.
        ''' </summary>
        Private isPrimaryPictogramField As Boolean

        ''' <summary>
        ''' Follows XmlSerializer's Specified convention: while False, the isPrimaryPictogram
        ''' element is left out on output even if the value is True. On input the serializer sets it
        ''' to True when the element is present.
        ''' </summary>
        Private isPrimaryPictogramFieldSpecified As Boolean

        ''' <summary>
        ''' Stays Nothing unless set, and a Nothing string element is simply omitted on output, so
        ''' no Specified flag is needed here.
        ''' </summary>
        Private pictogramDisplayUrlField As String

        Private pictogramField As Pictogram

        Private supplementaryInformationDisplayField As SupplementaryInformationDisplay

        Private imageField As Image

        ''' <summary>
        ''' Extension slot of the shared _ExtensionType. Reference-typed like the other optional
        ''' members, so leaving it Nothing omits the element.
        ''' </summary>
        Private _pictogramDisplayExtensionField As _ExtensionType

        ''' <summary>
        ''' Order fixes this element's position in the output sequence. The numbers 0 to 5 across
        ''' this class give the written order, and renumbering them changes the element order that
        ''' readers of the schema expect.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>
        Public Property isPrimaryPictogram() As Boolean
            Get
                Return Me.isPrimaryPictogramField
            End Get
            Set
                ' The field is assigned before notification, so a PropertyChanged handler that
                ' reads the property already sees the new value. The event fires on every set,
                ' even when the value is unchanged.
                Me.isPrimaryPictogramField = value
                Me.RaisePropertyChanged("isPrimaryPictogram")
            End Set
        End Property

        ''' <summary>
        ''' XmlIgnore keeps this flag out of the XML itself. Setting isPrimaryPictogram = True alone
        ''' does not flip this flag, so a caller must also set isPrimaryPictogramSpecified = True,
        ''' or the element is dropped on serialization.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property isPrimaryPictogramSpecified() As Boolean
            Get
                Return Me.isPrimaryPictogramFieldSpecified
            End Get
            Set
                ' Changing the flag raises its own notification name, separate from the one for
                ' the value, so listeners see two events when both are updated.
                Me.isPrimaryPictogramFieldSpecified = value
                Me.RaisePropertyChanged("isPrimaryPictogramSpecified")
            End Set
        End Property

        ''' <summary>
        ''' anyURI makes the serializer treat this string as xs:anyURI. The string is stored as
        ''' given with no checks in this setter.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="anyURI", Order:=1)>
        Public Property pictogramDisplayUrl() As String
            Get
                Return Me.pictogramDisplayUrlField
            End Get
            Set
                Me.pictogramDisplayUrlField = value
                Me.RaisePropertyChanged("pictogramDisplayUrl")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>
        Public Property pictogram() As Pictogram
            Get
                Return Me.pictogramField
            End Get
            Set
                Me.pictogramField = value
                Me.RaisePropertyChanged("pictogram")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>
        Public Property supplementaryInformationDisplay() As SupplementaryInformationDisplay
            Get
                Return Me.supplementaryInformationDisplayField
            End Get
            Set
                Me.supplementaryInformationDisplayField = value
                Me.RaisePropertyChanged("supplementaryInformationDisplay")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>
        Public Property image() As Image
            Get
                Return Me.imageField
            End Get
            Set
                Me.imageField = value
                Me.RaisePropertyChanged("image")
            End Set
        End Property

        ''' <summary>
        ''' Last element, at Order 5, so any extension content is written after image.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=5)>
        Public Property _pictogramDisplayExtension() As _ExtensionType
            Get
                Return Me._pictogramDisplayExtensionField
            End Get
            Set
                Me._pictogramDisplayExtensionField = value
                Me.RaisePropertyChanged("_pictogramDisplayExtension")
            End Set
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>
    <System.SerializableAttribute()>
    <System.Diagnostics.DebuggerStepThroughAttribute()>
    <System.ComponentModel.DesignerCategoryAttribute("code")>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/vms")>
    Partial Public Class MultiPageDisplay
        Inherits DisplayAreaSettings

        ''' <summary>
        ''' A nonNegativeInteger kept as a String: the value travels as text and this class applies
        ''' no numeric or sign checks to it.
        ''' </summary>
        Private sequenceGroupNumberField As String

        ''' <summary>
        ''' Each array entry becomes one repeated displayAreaSettings element with no wrapper
        ''' element around the list.
        ''' </summary>
        Private displayAreaSettingsField() As _MultiPageDisplayPageNumberDisplayAreaSettings

        Private _multiPageDisplayExtensionField As _ExtensionType

        ''' <summary>
        ''' DataType nonNegativeInteger tells the serializer the schema type for the text held in
        ''' sequenceGroupNumber.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=0)>
        Public Property sequenceGroupNumber() As String
            Get
                Return Me.sequenceGroupNumberField
            End Get
            Set
                Me.sequenceGroupNumberField = value
                Me.RaisePropertyChanged("sequenceGroupNumber")
            End Set
        End Property

        ''' <summary>
        ''' Because IsNullable is True, an entry that is Nothing inside the array is written as an
        ''' element with xsi:nil rather than skipped. A Nothing array writes no elements at all. The
        ''' getter returns the stored array itself, so changing its items in place raises no
        ''' PropertyChanged.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("displayAreaSettings", IsNullable:=True, Order:=1)>
        Public Property displayAreaSettings() As _MultiPageDisplayPageNumberDisplayAreaSettings()
            Get
                Return Me.displayAreaSettingsField
            End Get
            Set
                Me.displayAreaSettingsField = value
                Me.RaisePropertyChanged("displayAreaSettings")
            End Set
        End Property

        ''' <summary>
        ''' Extension element written after the page list, at Order 2.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>
        Public Property _multiPageDisplayExtension() As _ExtensionType
            Get
                Return Me._multiPageDisplayExtensionField
            End Get
            Set
                Me._multiPageDisplayExtensionField = value
                Me.RaisePropertyChanged("_multiPageDisplayExtension")
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Pairs one DisplayAreaSettings element with an integer index attribute so that VmsMessage can
    ''' list several display areas, each with its own number.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>
    <System.SerializableAttribute()>
    <System.Diagnostics.DebuggerStepThroughAttribute()>
    <System.ComponentModel.DesignerCategoryAttribute("code")>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/vms")>
    Public Class _VmsMessageDisplayAreaIndexDisplayAreaSettings
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' Declared as the base DisplayAreaSettings, so a PictogramDisplay or a MultiPageDisplay
        ''' instance can be stored here.
        ''' </summary>
        Private displayAreaSettingsField As DisplayAreaSettings

        ''' <summary>
        ''' A plain Integer with no Specified flag, so the displayAreaIndex attribute is always
        ''' written and reads 0 when never set.
        ''' </summary>
        Private displayAreaIndexField As Integer

        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>
        Public Property displayAreaSettings() As DisplayAreaSettings
            Get
                Return Me.displayAreaSettingsField
            End Get
            Set
                Me.displayAreaSettingsField = value
                Me.RaisePropertyChanged("displayAreaSettings")
            End Set
        End Property

        ''' <summary>
        ''' Written as an XML attribute on the wrapper element, not as a child element.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property displayAreaIndex() As Integer
            Get
                Return Me.displayAreaIndexField
            End Get
            Set
                Me.displayAreaIndexField = value
                Me.RaisePropertyChanged("displayAreaIndex")
            End Set
        End Property

        ''' <summary>
        ''' Raised by every setter in this class with the changed property's name.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Single notification point for all setters in the class. Protected, so derived classes
        ''' can raise the same event.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' In Visual Basic, RaiseEvent does nothing when no handler is attached, so setters
            ' work without any subscribers.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    ''' <summary>
    ''' Wraps a MessageInformationTypeEnum value so the element can also carry an _extendedValue
    ''' attribute next to the enum text.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>
    <System.SerializableAttribute()>
    <System.Diagnostics.DebuggerStepThroughAttribute()>
    <System.ComponentModel.DesignerCategoryAttribute("code")>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/vms")>
    Public Class _MessageInformationTypeEnum
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' When Nothing, the _extendedValue attribute is left off the element.
        ''' </summary>
        Private _extendedValueField As String

        ''' <summary>
        ''' An enum field defaults to its zero member, and with no Specified flag that default is
        ''' written whenever Value was never set.
        ''' </summary>
        Private valueField As MessageInformationTypeEnum

        ''' <summary>
        ''' Serialized as an attribute of the element whose text holds Value.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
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
        ''' XmlText makes the enum's serialized name the element's text content. Reading text that
        ''' names no member of the enum makes deserialization fail.
        ''' </summary>
        <System.Xml.Serialization.XmlTextAttribute()>
        Public Property Value() As MessageInformationTypeEnum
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
    ''' Same text-plus-attribute wrapper shape as _MessageInformationTypeEnum, here for
    ''' SettingReasonEnum values used by VmsMessage.codedReasonForSetting.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>
    <System.SerializableAttribute()>
    <System.Diagnostics.DebuggerStepThroughAttribute()>
    <System.ComponentModel.DesignerCategoryAttribute("code")>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/vms")>
    Public Class _SettingReasonEnum
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' Optional attribute text; Nothing keeps it out of the output.
        ''' </summary>
        Private _extendedValueField As String

        Private valueField As SettingReasonEnum

        <System.Xml.Serialization.XmlAttributeAttribute()>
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
        ''' Written as element text and always present, since there is no Specified flag for it.
        ''' </summary>
        <System.Xml.Serialization.XmlTextAttribute()>
        Public Property Value() As SettingReasonEnum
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
    ''' Holds one sign message setting. Its elements are written in the Order sequence 0 through 16,
    ''' and optional value-type members are guarded by their Specified companions.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>
    <System.SerializableAttribute()>
    <System.Diagnostics.DebuggerStepThroughAttribute()>
    <System.ComponentModel.DesignerCategoryAttribute("code")>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/vms")>
    Public Class VmsMessage
        Implements System.ComponentModel.INotifyPropertyChanged

        Private associatedTrafficManagementPlanField As String

        Private messageSetByField As MultilingualString

        ''' <summary>
        ''' Meaningful in the output only when setBySystemSpecified is True.
        ''' </summary>
        Private setBySystemField As Boolean

        ''' <summary>
        ''' Companion flag for setBySystem. Only the True state makes the serializer emit
        ''' setBySystem.
        ''' </summary>
        Private setBySystemFieldSpecified As Boolean

        Private reasonForSettingField As MultilingualString

        Private codedReasonForSettingField As _SettingReasonEnum

        ''' <summary>
        ''' A Nothing array writes nothing. A Nothing entry is written as a nil
        ''' messageInformationType element because the property is declared IsNullable.
        ''' </summary>
        Private messageInformationTypeField() As _MessageInformationTypeEnum

        Private primarySettingField As Boolean

        Private primarySettingFieldSpecified As Boolean

        Private mareNostrumCompliantField As Boolean

        Private mareNostrumCompliantFieldSpecified As Boolean

        ''' <summary>
        ''' A Date with no Specified flag, so timeLastSet is always written. A VmsMessage that was
        ''' never given a time serializes DateTime.MinValue.
        ''' </summary>
        Private timeLastSetField As Date

        Private requestedByField As MultilingualString

        ''' <summary>
        ''' Repeated relatedSituation elements, one per array entry, with no wrapper element.
        ''' </summary>
        Private relatedSituationField() As _SituationVersionedReference

        Private relatedSituationRecordField() As _SituationRecordVersionedReference

        ''' <summary>
        ''' Single-precision value. Whether it appears depends on
        ''' distanceFromClosestSituationRecordSpecified.
        ''' </summary>
        Private distanceFromClosestSituationRecordField As Single

        Private distanceFromClosestSituationRecordFieldSpecified As Boolean

        ''' <summary>
        ''' Single-precision value whose presence in the output is gated by
        ''' sequencingIntervalSpecified.
        ''' </summary>
        Private sequencingIntervalField As Single

        Private sequencingIntervalFieldSpecified As Boolean

        ''' <summary>
        ''' Each entry supplies its own displayAreaIndex attribute. This class keeps no check that
        ''' indexes are unique or ordered.
        ''' </summary>
        Private displayAreaSettingsField() As _VmsMessageDisplayAreaIndexDisplayAreaSettings

        Private imageField As Image

        Private _vmsMessageExtensionField As _ExtensionType

        ''' <summary>
        ''' First element of the message, at Order 0. A Nothing string is omitted.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>
        Public Property associatedTrafficManagementPlan() As String
            Get
                Return Me.associatedTrafficManagementPlanField
            End Get
            Set
                Me.associatedTrafficManagementPlanField = value
                Me.RaisePropertyChanged("associatedTrafficManagementPlan")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>
        Public Property messageSetBy() As MultilingualString
            Get
                Return Me.messageSetByField
            End Get
            Set
                Me.messageSetByField = value
                Me.RaisePropertyChanged("messageSetBy")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>
        Public Property setBySystem() As Boolean
            Get
                Return Me.setBySystemField
            End Get
            Set
                Me.setBySystemField = value
                Me.RaisePropertyChanged("setBySystem")
            End Set
        End Property

        ''' <summary>
        ''' For example, setting setBySystem = False with setBySystemSpecified = True writes the
        ''' element with false, while leaving the flag False writes no element at all.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property setBySystemSpecified() As Boolean
            Get
                Return Me.setBySystemFieldSpecified
            End Get
            Set
                Me.setBySystemFieldSpecified = value
                Me.RaisePropertyChanged("setBySystemSpecified")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>
        Public Property reasonForSetting() As MultilingualString
            Get
                Return Me.reasonForSettingField
            End Get
            Set
                Me.reasonForSettingField = value
                Me.RaisePropertyChanged("reasonForSetting")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>
        Public Property codedReasonForSetting() As _SettingReasonEnum
            Get
                Return Me.codedReasonForSettingField
            End Get
            Set
                Me.codedReasonForSettingField = value
                Me.RaisePropertyChanged("codedReasonForSetting")
            End Set
        End Property

        ''' <summary>
        ''' The explicit element name keeps each array item as a flat messageInformationType
        ''' element. IsNullable lets Nothing items round-trip as nil elements.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("messageInformationType", IsNullable:=True, Order:=5)>
        Public Property messageInformationType() As _MessageInformationTypeEnum()
            Get
                Return Me.messageInformationTypeField
            End Get
            Set
                Me.messageInformationTypeField = value
                Me.RaisePropertyChanged("messageInformationType")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=6)>
        Public Property primarySetting() As Boolean
            Get
                Return Me.primarySettingField
            End Get
            Set
                Me.primarySettingField = value
                Me.RaisePropertyChanged("primarySetting")
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property primarySettingSpecified() As Boolean
            Get
                Return Me.primarySettingFieldSpecified
            End Get
            Set
                Me.primarySettingFieldSpecified = value
                Me.RaisePropertyChanged("primarySettingSpecified")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=7)>
        Public Property mareNostrumCompliant() As Boolean
            Get
                Return Me.mareNostrumCompliantField
            End Get
            Set
                Me.mareNostrumCompliantField = value
                Me.RaisePropertyChanged("mareNostrumCompliant")
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property mareNostrumCompliantSpecified() As Boolean
            Get
                Return Me.mareNostrumCompliantFieldSpecified
            End Get
            Set
                Me.mareNostrumCompliantFieldSpecified = value
                Me.RaisePropertyChanged("mareNostrumCompliantSpecified")
            End Set
        End Property

        ''' <summary>
        ''' XmlSerializer writes a Date as xs:dateTime text, and DateTimeKind affects whether an
        ''' offset is appended.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=8)>
        Public Property timeLastSet() As Date
            Get
                Return Me.timeLastSetField
            End Get
            Set
                Me.timeLastSetField = value
                Me.RaisePropertyChanged("timeLastSet")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=9)>
        Public Property requestedBy() As MultilingualString
            Get
                Return Me.requestedByField
            End Get
            Set
                Me.requestedByField = value
                Me.RaisePropertyChanged("requestedBy")
            End Set
        End Property

        ''' <summary>
        ''' Array elements map one to one onto repeated relatedSituation elements in array order.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("relatedSituation", IsNullable:=True, Order:=10)>
        Public Property relatedSituation() As _SituationVersionedReference()
            Get
                Return Me.relatedSituationField
            End Get
            Set
                Me.relatedSituationField = value
                Me.RaisePropertyChanged("relatedSituation")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute("relatedSituationRecord", IsNullable:=True, Order:=11)>
        Public Property relatedSituationRecord() As _SituationRecordVersionedReference()
            Get
                Return Me.relatedSituationRecordField
            End Get
            Set
                Me.relatedSituationRecordField = value
                Me.RaisePropertyChanged("relatedSituationRecord")
            End Set
        End Property

        ''' <summary>
        ''' Stores the value even while the Specified flag is False, so a set value can silently
        ''' stay out of the XML.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=12)>
        Public Property distanceFromClosestSituationRecord() As Single
            Get
                Return Me.distanceFromClosestSituationRecordField
            End Get
            Set
                Me.distanceFromClosestSituationRecordField = value
                Me.RaisePropertyChanged("distanceFromClosestSituationRecord")
            End Set
        End Property

        ''' <summary>
        ''' XmlIgnore hides this flag from the XML. Set it to True together with
        ''' distanceFromClosestSituationRecord to have the distance written.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property distanceFromClosestSituationRecordSpecified() As Boolean
            Get
                Return Me.distanceFromClosestSituationRecordFieldSpecified
            End Get
            Set
                Me.distanceFromClosestSituationRecordFieldSpecified = value
                Me.RaisePropertyChanged("distanceFromClosestSituationRecordSpecified")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=13)>
        Public Property sequencingInterval() As Single
            Get
                Return Me.sequencingIntervalField
            End Get
            Set
                Me.sequencingIntervalField = value
                Me.RaisePropertyChanged("sequencingInterval")
            End Set
        End Property

        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property sequencingIntervalSpecified() As Boolean
            Get
                Return Me.sequencingIntervalFieldSpecified
            End Get
            Set
                Me.sequencingIntervalFieldSpecified = value
                Me.RaisePropertyChanged("sequencingIntervalSpecified")
            End Set
        End Property

        ''' <summary>
        ''' Same flat, nillable repeated-element layout as messageInformationType. Replacing the
        ''' whole array raises PropertyChanged, but editing its entries does not.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("displayAreaSettings", IsNullable:=True, Order:=14)>
        Public Property displayAreaSettings() As _VmsMessageDisplayAreaIndexDisplayAreaSettings()
            Get
                Return Me.displayAreaSettingsField
            End Get
            Set
                Me.displayAreaSettingsField = value
                Me.RaisePropertyChanged("displayAreaSettings")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=15)>
        Public Property image() As Image
            Get
                Return Me.imageField
            End Get
            Set
                Me.imageField = value
                Me.RaisePropertyChanged("image")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=16)>
        Public Property _vmsMessageExtension() As _ExtensionType
            Get
                Return Me._vmsMessageExtensionField
            End Get
            Set
                Me._vmsMessageExtensionField = value
                Me.RaisePropertyChanged("_vmsMessageExtension")
            End Set
        End Property

        ''' <summary>
        ''' Listeners receive the property name passed by each setter, which always matches the
        ''' public property's own name.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Shared by all setters in VmsMessage. Each call allocates a fresh
        ''' PropertyChangedEventArgs.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    ''' <summary>
    ''' Pairs a VmsMessage element with a messageIndex attribute so several messages can be listed
    ''' and told apart by number.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>
    <System.SerializableAttribute()>
    <System.Diagnostics.DebuggerStepThroughAttribute()>
    <System.ComponentModel.DesignerCategoryAttribute("code")>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/vms")>
    Public Class _VmsStatusMessageIndexVmsMessage
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' Nothing leaves out the vmsMessage element, while the messageIndex attribute is still
        ''' written.
        ''' </summary>
        Private vmsMessageField As VmsMessage

        Private messageIndexField As Integer

        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>
        Public Property vmsMessage() As VmsMessage
            Get
                Return Me.vmsMessageField
            End Get
            Set
                Me.vmsMessageField = value
                Me.RaisePropertyChanged("vmsMessage")
            End Set
        End Property

        ''' <summary>
        ''' Always written as an attribute; it defaults to 0 when never set.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>
        Public Property messageIndex() As Integer
            Get
                Return Me.messageIndexField
            End Get
            Set
                Me.messageIndexField = value
                Me.RaisePropertyChanged("messageIndex")
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    ''' <summary>
    ''' Text-plus-attribute wrapper for WorkingStatusEnum, matching the other enum wrappers in this
    ''' namespace.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0")>
    <System.SerializableAttribute()>
    <System.Diagnostics.DebuggerStepThroughAttribute()>
    <System.ComponentModel.DesignerCategoryAttribute("code")>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/vms")>
    Public Class _WorkingStatusEnum
        Implements System.ComponentModel.INotifyPropertyChanged

        Private _extendedValueField As String

        Private valueField As WorkingStatusEnum

        <System.Xml.Serialization.XmlAttributeAttribute()>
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
        ''' The enum name becomes the element text, and any _extendedValue goes into an attribute on
        ''' the same element.
        ''' </summary>
        <System.Xml.Serialization.XmlTextAttribute()>
        Public Property Value() As WorkingStatusEnum
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
                Me.RaisePropertyChanged("Value")
            End Set
        End Property

        ''' <summary>
        ''' Raised by both setters of this wrapper, named _extendedValue or Value.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

End Namespace
