' Holds XML-serializable data records for the sign schema namespace declared on each class.
' Several wrapper classes pair one enum value, written as the element's text, with an optional
' free-text `_extendedValue` attribute. Three record classes combine those wrappers with byte
' payloads, a decimal and `_ExtensionType` elements: an image, a displayed number with its unit,
' and a block of pictogram attribute bytes. XmlSerializer builds instances on read by assigning
' each property through its setter, and on write emits elements in the sequence given by their
' Order values. Every setter stores its value and then calls the class's own RaisePropertyChanged,
' so listeners are told of each assignment by property name.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Xml.Serialization

Namespace BRARIVONorwayService
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/vms")>  _
    Partial Public Class _ImageFormatEnum
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Stays Nothing until assigned. XmlSerializer omits an attribute whose value is Nothing,
        ''' so only instances that set it carry the attribute in their XML.
        ''' </summary>
        Private _extendedValueField As String
        
        ''' <summary>
        ''' An enum field starts at its underlying zero value. An instance whose Value was never set
        ''' is therefore still written, using the enum's zero value as its text.
        ''' </summary>
        Private valueField As ImageFormatEnum
        
        ''' <summary>
        ''' No AttributeName is given, so the attribute is named exactly `_extendedValue`, leading
        ''' underscore included. It sits on the same element as the enum text.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property _extendedValue() As String
            Get
                Return Me._extendedValueField
            End Get
            Set
                Me._extendedValueField = value
                ' This string must match the property name exactly. Listeners filter on it, so
                ' renaming the property without changing the string silently stops their updates.
                Me.RaisePropertyChanged("_extendedValue")
            End Set
        End Property
        
        ''' <summary>
        ''' XmlText makes the enum the element's text content. On write, the member's XML name is
        ''' emitted. On read, the text is parsed back, and deserialization fails if the text matches
        ''' no member.
        ''' </summary>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As ImageFormatEnum
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
                ' The setter does no comparison, so the event fires on every assignment, even one
                ' that repeats the current value.
                Me.RaisePropertyChanged("Value")
            End Set
        End Property
        
        ''' <summary>
        ''' Declaring the event gives VB a hidden backing field, PropertyChangedEvent, which
        ''' RaisePropertyChanged reads directly.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' The delegate is copied to a local before the test. A handler removed on another
            ' thread between the check and the call therefore cannot leave a Nothing reference to
            ' invoke.
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            ' With no subscribers the field is Nothing and the call is skipped. Instances created
            ' by XmlSerializer have no handlers while their properties are being filled, so
            ' nothing is notified during reading.
            If (Not (propertyChanged) Is Nothing) Then
                ' Sender is Me, so one handler can serve many instances. Handlers run
                ' synchronously inside the setter, and an exception thrown by a handler propagates
                ' out of the property assignment.
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/vms")>  _
    Partial Public Class Image
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Raw image bytes. The base64Binary data type makes XmlSerializer write them as base64
        ''' text; for example, the bytes 1, 2, 3 become the text AQID.
        ''' </summary>
        Private imageDataField() As Byte
        
        ''' <summary>
        ''' A wrapper is used instead of the bare enum so the format element can also carry the
        ''' `_extendedValue` attribute.
        ''' </summary>
        Private imageFormatField As _ImageFormatEnum
        
        Private _imageExtensionField As _ExtensionType
        
        ''' <summary>
        ''' Order values 0, 1 and 2 fix the written element sequence: imageData, then imageFormat,
        ''' then `_imageExtension`. Once one element in a class has an Order, XmlSerializer requires
        ''' Order on all of them.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary", Order:=0)>  _
        Public Property imageData() As Byte()
            Get
                Return Me.imageDataField
            End Get
            Set
                ' Only the array reference is stored, not a copy. Later edits to the caller's
                ' array show through this property without raising PropertyChanged.
                Me.imageDataField = value
                Me.RaisePropertyChanged("imageData")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property imageFormat() As _ImageFormatEnum
            Get
                Return Me.imageFormatField
            End Get
            Set
                ' Replacing the wrapper raises imageFormat here. Changing Value on the existing
                ' wrapper raises only that wrapper's own event, not this one.
                Me.imageFormatField = value
                Me.RaisePropertyChanged("imageFormat")
            End Set
        End Property
        
        ''' <summary>
        ''' Without an ElementName the XML element is named `_imageExtension`, matching the property
        ''' name with its underscore.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property _imageExtension() As _ExtensionType
            Get
                Return Me._imageExtensionField
            End Get
            Set
                ' A Nothing extension is simply left out of the written XML, because the element
                ' is not marked nullable.
                Me._imageExtensionField = value
                Me.RaisePropertyChanged("_imageExtension")
            End Set
        End Property
        
        ''' <summary>
        ''' Each class declares its own event and helper rather than sharing a base type, so a
        ''' subscriber must attach to every instance it watches.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            ' Same snapshot-then-test pattern as the other classes. It keeps the null check and
            ' the invocation on one delegate value.
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/vms")>  _
    Partial Public Class _SupplementalPictogramEnum
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Free-text companion to the supplemental pictogram enum, written as an attribute only
        ''' when it is not Nothing.
        ''' </summary>
        Private _extendedValueField As String
        
        ''' <summary>
        ''' Parsed from the element text on read. Text that names no SupplementalPictogramEnum
        ''' member makes deserialization fail.
        ''' </summary>
        Private valueField As SupplementalPictogramEnum
        
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property _extendedValue() As String
            Get
                Return Me._extendedValueField
            End Get
            Set
                Me._extendedValueField = value
                ' Notification fires only after the field is written, so a handler reading the
                ' property sees the new value.
                Me.RaisePropertyChanged("_extendedValue")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As SupplementalPictogramEnum
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
                ' A listener that needs the old value must keep its own copy; the event arguments
                ' carry only the property name.
                Me.RaisePropertyChanged("Value")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/vms")>  _
    Partial Public Class _UnitOfMeasureEnum
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Optional free text carried beside the unit enum on the same element.
        ''' </summary>
        Private _extendedValueField As String
        
        ''' <summary>
        ''' Defaults to the UnitOfMeasureEnum zero value until assigned or read from XML.
        ''' </summary>
        Private valueField As UnitOfMeasureEnum
        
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
        ''' Serialized as text content, so the unit appears as the body of the unitOfMeasure element
        ''' in DisplayedNumericalInformation.
        ''' </summary>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As UnitOfMeasureEnum
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
                ' Raised unconditionally, so repeated writes of the same unit notify each time.
                Me.RaisePropertyChanged("Value")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/vms")>  _
    Partial Public Class _DisplayedNumericalInformationTypeEnum
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Extension text for the numerical information type. Its absence is represented by
        ''' Nothing, not by an empty string.
        ''' </summary>
        Private _extendedValueField As String
        
        ''' <summary>
        ''' Holds the DisplayedNumericalInformationTypeEnum member read from the element's text.
        ''' </summary>
        Private valueField As DisplayedNumericalInformationTypeEnum
        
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
        ''' Because Value is XmlText, the wrapper can have no child elements; only the
        ''' `_extendedValue` attribute can be added beside it.
        ''' </summary>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As DisplayedNumericalInformationTypeEnum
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
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/vms")>  _
    Partial Public Class DisplayedNumericalInformation
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' The type, value and unit are stored independently. Nothing here checks that a unit suits
        ''' a type; each is set and serialized on its own.
        ''' </summary>
        Private numericalInformationTypeField As _DisplayedNumericalInformationTypeEnum
        
        ''' <summary>
        ''' Decimal is a value type and cannot be Nothing. Until assigned it holds 0, so an unset
        ''' value looks the same as a real 0.
        ''' </summary>
        Private numericValueField As Decimal
        
        Private unitOfMeasureField As _UnitOfMeasureEnum
        
        Private _displayedNumericalInformationExtensionField As _ExtensionType
        
        ''' <summary>
        ''' Order 0 places the type element first. A reader built from the same class expects the
        ''' elements in this order.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>  _
        Public Property numericalInformationType() As _DisplayedNumericalInformationTypeEnum
            Get
                Return Me.numericalInformationTypeField
            End Get
            Set
                Me.numericalInformationTypeField = value
                Me.RaisePropertyChanged("numericalInformationType")
            End Set
        End Property
        
        ''' <summary>
        ''' XmlSerializer writes Decimal in culture-invariant form. For example, 12.5 is written as
        ''' 12.5 even where the thread culture uses a comma.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property numericValue() As Decimal
            Get
                Return Me.numericValueField
            End Get
            Set
                Me.numericValueField = value
                ' Decimal assignment copies the value, so unlike the byte arrays, later changes
                ' elsewhere cannot alter this field silently.
                Me.RaisePropertyChanged("numericValue")
            End Set
        End Property
        
        ''' <summary>
        ''' Order 2 puts the unit after the numeric value, so in the XML the number precedes its
        ''' unit.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>  _
        Public Property unitOfMeasure() As _UnitOfMeasureEnum
            Get
                Return Me.unitOfMeasureField
            End Get
            Set
                Me.unitOfMeasureField = value
                Me.RaisePropertyChanged("unitOfMeasure")
            End Set
        End Property
        
        ''' <summary>
        ''' Order 3 makes the extension the last child element, after type, value and unit.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=3)>  _
        Public Property _displayedNumericalInformationExtension() As _ExtensionType
            Get
                Return Me._displayedNumericalInformationExtensionField
            End Get
            Set
                Me._displayedNumericalInformationExtensionField = value
                Me.RaisePropertyChanged("_displayedNumericalInformationExtension")
            End Set
        End Property
        
        ''' <summary>
        ''' The event is part of INotifyPropertyChanged, so binding code that only knows the
        ''' interface can watch this record.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/vms")>  _
    Partial Public Class _PictogramEnum
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Extension attribute text for the pictogram enum. It is omitted from the output while
        ''' Nothing.
        ''' </summary>
        Private _extendedValueField As String
        
        ''' <summary>
        ''' Enum-typed storage. An unknown element text is rejected at read time, not stored.
        ''' </summary>
        Private valueField As PictogramEnum
        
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
        ''' Written as the element's text content. The XML member name, not the numeric enum value,
        ''' is what appears.
        ''' </summary>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As PictogramEnum
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
                ' As in every class here, the event name string duplicates the property name and
                ' must be kept in step with it.
                Me.RaisePropertyChanged("Value")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/vms")>  _
    Partial Public Class _CompositePictogramEnum
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Extension attribute text for the composite pictogram enum.
        ''' </summary>
        Private _extendedValueField As String
        
        ''' <summary>
        ''' Holds the CompositePictogramEnum member, starting from the enum's zero value.
        ''' </summary>
        Private valueField As CompositePictogramEnum
        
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
        ''' The enum's XML text form is its member name unless that member carries its own XmlEnum
        ''' mapping.
        ''' </summary>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As CompositePictogramEnum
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
        ''' Protected, so a class deriving from this one can raise the event for properties it adds.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/vms")>  _
    Partial Public Class GddPictogramAttributes
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Opaque attribute bytes written as base64 text. This class neither reads nor checks their
        ''' content.
        ''' </summary>
        Private attributesField() As Byte
        
        Private _gddPictogramAttributesExtensionField As _ExtensionType
        
        ''' <summary>
        ''' Despite its name, attributes is a child element, not an XML attribute;
        ''' XmlElementAttribute with Order 0 places it first.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary", Order:=0)>  _
        Public Property attributes() As Byte()
            Get
                Return Me.attributesField
            End Get
            Set
                Me.attributesField = value
                ' Assigning a new array raises the event, but editing bytes inside the stored
                ' array does not.
                Me.RaisePropertyChanged("attributes")
            End Set
        End Property
        
        ''' <summary>
        ''' Order 1 places the extension after the attribute bytes.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>  _
        Public Property _gddPictogramAttributesExtension() As _ExtensionType
            Get
                Return Me._gddPictogramAttributesExtensionField
            End Get
            Set
                Me._gddPictogramAttributesExtensionField = value
                Me.RaisePropertyChanged("_gddPictogramAttributesExtension")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/vms")>  _
    Partial Public Class _GddServiceCategoryEnum
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Extension text for the service category enum. It is written only when set.
        ''' </summary>
        Private _extendedValueField As String
        
        ''' <summary>
        ''' GddServiceCategoryEnum value, read from and written to the element's text.
        ''' </summary>
        Private valueField As GddServiceCategoryEnum
        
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
        ''' Like the other enum wrappers, this one maps to a single element whose text is the member
        ''' name and whose optional attribute is `_extendedValue`.
        ''' </summary>
        <System.Xml.Serialization.XmlTextAttribute()>  _
        Public Property Value() As GddServiceCategoryEnum
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
                ' Fires after the new category is stored, once per assignment.
                Me.RaisePropertyChanged("Value")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                ' Invoked with a fresh PropertyChangedEventArgs per call, so handlers never share
                ' argument objects between notifications.
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
End Namespace
