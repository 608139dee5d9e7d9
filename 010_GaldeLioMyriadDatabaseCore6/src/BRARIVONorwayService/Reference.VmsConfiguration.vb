' Defines the XML data classes for variable message signs and an extension container, which
' XmlSerializer uses to read and write elements in the schema namespaces given by each XmlType
' attribute. A Vms record holds scalar sign facts, three enum wrapper objects that pair a value
' with an optional extended string, and a VmsConfiguration that lists indexed display areas. Every
' class keeps its data in private fields behind properties whose setters store the value and then
' raise PropertyChanged, so a bound view sees each assignment. Element order on output follows
' each property's Order number, and optional value-type elements are written only when their
' paired Specified flag is True.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace BRARIVONorwayService
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://datex2.eu/schema/3/common")>  _
    Partial Public Class _GenericPublicationExtensionType
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Holds the data dictionary entries; like the other reference fields here it starts as
        ''' Nothing, and stays Nothing after deserialization when the input has no matching element.
        ''' </summary>
        Private dataDictionaryPublicationField() As DataDictionary
        
        Private cctvStatusPublicationField As CctvStatusPublication
        
        Private cctvSiteTablePublicationField As CctvSiteTablePublication
        
        Private alertCLocationCodeTablePublicationField() As AlertCLocationCodeTable
        
        ''' <summary>
        ''' Holds XML elements that match none of the typed members, so unknown extension content
        ''' read from input can be written back out instead of being dropped.
        ''' </summary>
        Private anyField() As System.Xml.XmlElement
        
        ''' <summary>
        ''' XmlArray wraps the entries in one container element named after the property, and
        ''' XmlArrayItem names each child "dataDictionary" in its own namespace; with IsNullable
        ''' false, no xsi:nil placeholder is written for a Nothing entry.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(Order:=0),  _
         System.Xml.Serialization.XmlArrayItemAttribute("dataDictionary", Namespace:="http://datex2.eu/schema/3/dataDictionaryExtension", IsNullable:=false)>  _
        Public Property dataDictionaryPublication() As DataDictionary()
            Get
                Return Me.dataDictionaryPublicationField
            End Get
            Set
                Me.dataDictionaryPublicationField = value
                ' The name passed must match the property name exactly, because listeners compare
                ' it against property names.
                Me.RaisePropertyChanged("dataDictionaryPublication")
            End Set
        End Property
        
        ''' <summary>
        ''' Order fixes this element's position among siblings when written; once one member of a
        ''' class uses Order, XmlSerializer requires every element member of that class to have one.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property cctvStatusPublication() As CctvStatusPublication
            Get
                Return Me.cctvStatusPublicationField
            End Get
            Set
                Me.cctvStatusPublicationField = value
                Me.RaisePropertyChanged("cctvStatusPublication")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property cctvSiteTablePublication() As CctvSiteTablePublication
            Get
                Return Me.cctvSiteTablePublicationField
            End Get
            Set
                Me.cctvSiteTablePublicationField = value
                Me.RaisePropertyChanged("cctvSiteTablePublication")
            End Set
        End Property
        
        ''' <summary>
        ''' Same wrapping scheme as the dictionary array, but the items live in a different
        ''' namespace, so a reader must match both the wrapper name in this type's namespace and the
        ''' item name in the item namespace.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(Order:=3),  _
         System.Xml.Serialization.XmlArrayItemAttribute("alertCLocationCodeTable", Namespace:="http://datex2.eu/schema/3/alertCLocationCodeTableExtension", IsNullable:=false)>  _
        Public Property alertCLocationCodeTablePublication() As AlertCLocationCodeTable()
            Get
                Return Me.alertCLocationCodeTablePublicationField
            End Get
            Set
                Me.alertCLocationCodeTablePublicationField = value
                Me.RaisePropertyChanged("alertCLocationCodeTablePublication")
            End Set
        End Property
        
        ''' <summary>
        ''' Placed last at Order 4 so any unmatched elements are written after the four typed
        ''' members; on reading, XmlSerializer collects here every child element it could not map to
        ''' those members.
        ''' </summary>
        <System.Xml.Serialization.XmlAnyElementAttribute(Order:=4)>  _
        Public Property Any() As System.Xml.XmlElement()
            Get
                Return Me.anyField
            End Get
            Set
                Me.anyField = value
                Me.RaisePropertyChanged("Any")
            End Set
        End Property
        
        ''' <summary>
        ''' Listeners subscribe here; Visual Basic keeps the subscribed handlers in a hidden field
        ''' named PropertyChangedEvent, which RaisePropertyChanged reads.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Notifies listeners that a property was assigned; it runs on every set, even when the new
        ''' value equals the old one.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Copying the delegate to a local first means that a handler removed by another thread
            ' between the test and the call cannot leave a Nothing reference to invoke.
            Dim handler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            ' Not is applied to the whole Is test, so this reads as "handler IsNot Nothing"; with
            ' no subscribers the method does nothing.
            If (Not (handler) Is Nothing) Then
                handler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://datex2.eu/schema/3/vms")>  _
    Partial Public Class _DedicatedUsageEnum
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Wraps a dedicated-usage enum value together with an optional free string, so the element
        ''' can carry a value outside the fixed enum list.
        ''' </summary>
        Private _extendedValueField As String
        
        Private valueField As DedicatedUsageEnum
        
        ''' <summary>
        ''' Written as an XML attribute on the element; when it is Nothing the attribute is left
        ''' out.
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
        ''' XmlText makes the enum value the text content of the element itself, rather than a child
        ''' element.
        ''' </summary>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As DedicatedUsageEnum
            Get
                ' The field is a value type, so a wrapper built but never assigned returns the
                ' enum's zero member rather than Nothing.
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
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://datex2.eu/schema/3/vms")>  _
    Partial Public Class _VmsTypeEnum
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Same value-plus-attribute pattern as the dedicated-usage wrapper, here carrying the sign
        ''' type.
        ''' </summary>
        Private _extendedValueField As String
        
        Private valueField As VmsTypeEnum
        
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
        ''' There is no Specified flag for the text value, so whenever the wrapper object exists its
        ''' Value is written, even if never set.
        ''' </summary>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As VmsTypeEnum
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
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://datex2.eu/schema/3/vms")>  _
    Partial Public Class _PhysicalSupportEnum
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Same pattern again, for the physical support of the sign; the enum itself is declared
        ''' elsewhere in this namespace.
        ''' </summary>
        Private _extendedValueField As String
        
        Private valueField As PhysicalSupportEnum
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property _extendedValue() As String
            Get
                Return Me._extendedValueField
            End Get
            Set
                ' The extended string and the enum Value are stored independently; setting one
                ' never clears or checks the other.
                Me._extendedValueField = value
                Me.RaisePropertyChanged("_extendedValue")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As PhysicalSupportEnum
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
                Me.RaisePropertyChanged("Value")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Each class has its own copy of this helper because each declares its own PropertyChanged
        ''' event.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim handler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (handler) Is Nothing) Then
                handler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://datex2.eu/schema/3/vms")>  _
    Partial Public Class Vms
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Describes one sign: its physical traits, optional dimensions, configuration of display
        ''' areas, location and an extension slot.
        ''' </summary>
        Private lanternsPresentField As Boolean
        
        ''' <summary>
        ''' A Boolean alone cannot show "absent" because False is also a real value; XmlSerializer
        ''' writes lanternsPresent only when this flag is True, and sets it True when the element is
        ''' read.
        ''' </summary>
        Private lanternsPresentFieldSpecified As Boolean
        
        Private descriptionField As MultilingualString
        
        Private ownerField As MultilingualString
        
        Private physicalSupportField As _PhysicalSupportEnum
        
        Private vmsTypeField As _VmsTypeEnum
        
        Private vmsTypeCodeField As String
        
        Private dynamicallyConfigurableField As Boolean
        
        Private dynamicallyConfigurableFieldSpecified As Boolean
        
        ''' <summary>
        ''' Display height, width and height above carriageway are Single values with their own
        ''' Specified flags; none of them is range-checked here, so negative or zero values pass
        ''' through unchanged.
        ''' </summary>
        Private displayHeightField As Single
        
        Private displayHeightFieldSpecified As Boolean
        
        Private displayWidthField As Single
        
        Private displayWidthFieldSpecified As Boolean
        
        Private heightAboveCarriagewayField As Single
        
        Private heightAboveCarriagewayFieldSpecified As Boolean
        
        Private dedicatedUsageField As _DedicatedUsageEnum
        
        Private vmsConfigurationField As VmsConfiguration
        
        Private vmsLocationField As Location
        
        Private managedLogicalLocationField As ManagedLogicalLocation
        
        Private imageLinkField As UrlLink
        
        Private _vmsExtensionField As _ExtensionType
        
        ''' <summary>
        ''' Orders 0 through 15 fix the child sequence of a Vms element: lanternsPresent first, then
        ''' description, owner, physicalSupport and so on, with _vmsExtension last.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property lanternsPresent() As Boolean
            Get
                Return Me.lanternsPresentField
            End Get
            Set
                ' Assigning the value does not set lanternsPresentSpecified; a caller who sets
                ' True here but leaves the flag False gets no lanternsPresent element in the
                ' output.
                Me.lanternsPresentField = value
                Me.RaisePropertyChanged("lanternsPresent")
            End Set
        End Property
        
        ''' <summary>
        ''' XmlIgnore keeps the flag itself out of the XML; XmlSerializer finds it only by the name
        ''' pattern "member name plus Specified".
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property lanternsPresentSpecified() As Boolean
            Get
                Return Me.lanternsPresentFieldSpecified
            End Get
            Set
                Me.lanternsPresentFieldSpecified = value
                Me.RaisePropertyChanged("lanternsPresentSpecified")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property description() As MultilingualString
            Get
                Return Me.descriptionField
            End Get
            Set
                Me.descriptionField = value
                Me.RaisePropertyChanged("description")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property owner() As MultilingualString
            Get
                Return Me.ownerField
            End Get
            Set
                Me.ownerField = value
                Me.RaisePropertyChanged("owner")
            End Set
        End Property
        
        ''' <summary>
        ''' A reference to a wrapper object, so leaving it Nothing omits the physicalSupport element
        ''' entirely, unlike the wrapper's own Value.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property physicalSupport() As _PhysicalSupportEnum
            Get
                Return Me.physicalSupportField
            End Get
            Set
                Me.physicalSupportField = value
                Me.RaisePropertyChanged("physicalSupport")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>  _
        Public Property vmsType() As _VmsTypeEnum
            Get
                Return Me.vmsTypeField
            End Get
            Set
                Me.vmsTypeField = value
                Me.RaisePropertyChanged("vmsType")
            End Set
        End Property
        
        ''' <summary>
        ''' A plain string written beside the vmsType wrapper; nothing here keeps the two consistent
        ''' with each other.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=5)>  _
        Public Property vmsTypeCode() As String
            Get
                Return Me.vmsTypeCodeField
            End Get
            Set
                Me.vmsTypeCodeField = value
                Me.RaisePropertyChanged("vmsTypeCode")
            End Set
        End Property
        
        ''' <summary>
        ''' Same Specified pairing as lanternsPresent: for example, setting dynamicallyConfigurable
        ''' to False and its flag to True writes the element with false, while leaving the flag
        ''' False writes nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=6)>  _
        Public Property dynamicallyConfigurable() As Boolean
            Get
                Return Me.dynamicallyConfigurableField
            End Get
            Set
                Me.dynamicallyConfigurableField = value
                Me.RaisePropertyChanged("dynamicallyConfigurable")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property dynamicallyConfigurableSpecified() As Boolean
            Get
                Return Me.dynamicallyConfigurableFieldSpecified
            End Get
            Set
                Me.dynamicallyConfigurableFieldSpecified = value
                Me.RaisePropertyChanged("dynamicallyConfigurableSpecified")
            End Set
        End Property
        
        ''' <summary>
        ''' Written only when displayHeightSpecified is True; the value 0 with the flag False
        ''' produces no element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=7)>  _
        Public Property displayHeight() As Single
            Get
                Return Me.displayHeightField
            End Get
            Set
                Me.displayHeightField = value
                Me.RaisePropertyChanged("displayHeight")
            End Set
        End Property
        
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
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=8)>  _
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
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=9)>  _
        Public Property heightAboveCarriageway() As Single
            Get
                Return Me.heightAboveCarriagewayField
            End Get
            Set
                Me.heightAboveCarriagewayField = value
                Me.RaisePropertyChanged("heightAboveCarriageway")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property heightAboveCarriagewaySpecified() As Boolean
            Get
                Return Me.heightAboveCarriagewayFieldSpecified
            End Get
            Set
                Me.heightAboveCarriagewayFieldSpecified = value
                Me.RaisePropertyChanged("heightAboveCarriagewaySpecified")
            End Set
        End Property
        
        ''' <summary>
        ''' Reference to an enum wrapper, so Nothing means no dedicatedUsage element; a wrapper
        ''' whose _extendedValue is set still writes its enum text.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=10)>  _
        Public Property dedicatedUsage() As _DedicatedUsageEnum
            Get
                Return Me.dedicatedUsageField
            End Get
            Set
                Me.dedicatedUsageField = value
                Me.RaisePropertyChanged("dedicatedUsage")
            End Set
        End Property
        
        ''' <summary>
        ''' Nested object holding the display area layout; when Nothing, the vmsConfiguration
        ''' element is not written.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=11)>  _
        Public Property vmsConfiguration() As VmsConfiguration
            Get
                Return Me.vmsConfigurationField
            End Get
            Set
                Me.vmsConfigurationField = value
                Me.RaisePropertyChanged("vmsConfiguration")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=12)>  _
        Public Property vmsLocation() As Location
            Get
                Return Me.vmsLocationField
            End Get
            Set
                Me.vmsLocationField = value
                Me.RaisePropertyChanged("vmsLocation")
            End Set
        End Property
        
        ''' <summary>
        ''' Stored and written as a separate element after vmsLocation; the two locations are not
        ''' compared or linked here.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=13)>  _
        Public Property managedLogicalLocation() As ManagedLogicalLocation
            Get
                Return Me.managedLogicalLocationField
            End Get
            Set
                Me.managedLogicalLocationField = value
                Me.RaisePropertyChanged("managedLogicalLocation")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=14)>  _
        Public Property imageLink() As UrlLink
            Get
                Return Me.imageLinkField
            End Get
            Set
                Me.imageLinkField = value
                Me.RaisePropertyChanged("imageLink")
            End Set
        End Property
        
        ''' <summary>
        ''' Extension slot of the shared extension type, always written last among Vms children when
        ''' present.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=15)>  _
        Public Property _vmsExtension() As _ExtensionType
            Get
                Return Me._vmsExtensionField
            End Get
            Set
                Me._vmsExtensionField = value
                Me.RaisePropertyChanged("_vmsExtension")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Every setter in this class, including those of the Specified flags, calls this with its
        ''' own property name.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim handler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (handler) Is Nothing) Then
                handler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://datex2.eu/schema/3/vms")>  _
    Partial Public Class VmsConfiguration
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Counts display areas as text, since the nonNegativeInteger schema type is carried in a
        ''' String; nothing here checks that it is numeric or that it equals the number of
        ''' displayArea entries.
        ''' </summary>
        Private numberOfDisplayAreasField As String
        
        Private displayAreaField() As _VmsConfigurationDisplayAreaIndexDisplayArea
        
        Private _vmsConfigurationExtensionField As _ExtensionType
        
        ''' <summary>
        ''' DataType tells XmlSerializer which schema type to name for this string element; the
        ''' class itself stores whatever text it is given.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="nonNegativeInteger", Order:=0)>  _
        Public Property numberOfDisplayAreas() As String
            Get
                Return Me.numberOfDisplayAreasField
            End Get
            Set
                Me.numberOfDisplayAreasField = value
                Me.RaisePropertyChanged("numberOfDisplayAreas")
            End Set
        End Property
        
        ''' <summary>
        ''' With no XmlArray attribute the array is not wrapped, so each entry becomes a repeated
        ''' displayArea element directly under vmsConfiguration; IsNullable true writes a Nothing
        ''' entry as an empty displayArea with xsi:nil set, so an array of three entries where the
        ''' middle one is Nothing still yields three elements.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("displayArea", IsNullable:=true, Order:=1)>  _
        Public Property displayArea() As _VmsConfigurationDisplayAreaIndexDisplayArea()
            Get
                Return Me.displayAreaField
            End Get
            Set
                ' The array reference is stored as given; changing an element inside the array
                ' later does not raise PropertyChanged, only assigning a new array does.
                Me.displayAreaField = value
                Me.RaisePropertyChanged("displayArea")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property _vmsConfigurationExtension() As _ExtensionType
            Get
                Return Me._vmsConfigurationExtensionField
            End Get
            Set
                Me._vmsConfigurationExtensionField = value
                Me.RaisePropertyChanged("_vmsConfigurationExtension")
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
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://datex2.eu/schema/3/vms")>  _
    Partial Public Class _VmsConfigurationDisplayAreaIndexDisplayArea
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Pairs one display area with its integer index, which is written as an attribute on the
        ''' same displayArea element that holds the area's content.
        ''' </summary>
        Private displayAreaField As DisplayArea
        
        ''' <summary>
        ''' Integer field with no Specified flag, so an entry whose index was never set is written
        ''' with displayAreaIndex 0.
        ''' </summary>
        Private displayAreaIndexField As Integer
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property displayArea() As DisplayArea
            Get
                Return Me.displayAreaField
            End Get
            Set
                Me.displayAreaField = value
                Me.RaisePropertyChanged("displayArea")
            End Set
        End Property
        
        ''' <summary>
        ''' Written as an attribute, so it appears on the displayArea element; two entries may carry
        ''' the same index, since nothing here checks for duplicates.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property displayAreaIndex() As Integer
            Get
                Return Me.displayAreaIndexField
            End Get
            Set
                Me.displayAreaIndexField = value
                Me.RaisePropertyChanged("displayAreaIndex")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Raises the event for displayArea and displayAreaIndex assignments in the same way as the
        ''' other classes.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim handler As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (handler) Is Nothing) Then
                handler(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
End Namespace
