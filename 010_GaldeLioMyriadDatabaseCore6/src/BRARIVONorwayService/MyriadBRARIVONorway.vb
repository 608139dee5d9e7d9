' Maps the calendar and named-area parts of a traffic-data XML schema to serializable objects,
' split between a common namespace and a location-referencing namespace. Each class keeps its
' values in private fields behind properties whose setters store the value and then raise
' PropertyChanged, so observers and data bindings see every assignment. Small wrapper classes pair
' an enumeration, written as element text, with an optional free string attribute. SpecialDay with
' PublicHoliday, and NamedArea with its subclasses, form inheritance chains that XmlSerializer
' resolves through XmlInclude declarations when it reads or writes xsi:type.
Namespace BRARIVONorwayService

    ''' <summary>
    ''' Marks the wrapper for runtime serialization, makes the debugger step over its members and
    ''' opens it as code rather than a designer; the XmlType namespace puts its serialized form in
    ''' the common schema namespace.
    ''' </summary>
    <System.Serializable(), _
      System.CodeDom.Compiler.GeneratedCode("System.Xml", "4.8.9037.0"), _
      System.Diagnostics.DebuggerStepThrough(), _
      System.ComponentModel.DesignerCategory("code"), _
      System.Xml.Serialization.XmlType(Namespace:="http://datex2.eu/schema/3/common")> _
    Public Class _CalendarWeekWithinMonthEnum
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' Written as the _extendedValue XML attribute; it stays Nothing until assigned, and the
        ''' serializer omits the attribute while it is Nothing.
        ''' </summary>
        Private _extendedValueField As String

        ''' <summary>
        ''' The enumeration is a value type, so this field is never Nothing; a wrapper whose Value
        ''' was never set holds the enum's zero value and still writes that member's name as element
        ''' text.
        ''' </summary>
        Private valueField As CalendarWeekWithinMonthEnum

        '''<remarks/>
        <System.Xml.Serialization.XmlAttributeAttribute()> _
        Public Property _extendedValue() As String
            Get
                Return Me._extendedValueField
            End Get
            Set(value As String)
                ' The value is stored before the event is raised, so a handler that reads the
                ' property back sees the new value; the event fires even when the value has not
                ' changed.
                Me._extendedValueField = value
                ' The string must match the property name exactly, because listeners use it to
                ' decide what to refresh; a misspelling gives no error and simply leaves them
                ' stale.
                Me.RaisePropertyChanged("_extendedValue")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlTextAttribute()> _
        Public Property Value() As CalendarWeekWithinMonthEnum
            Get
                ' XmlTextAttribute makes the serializer map the element's text content to this
                ' value by enum member name; text matching no member makes deserialization fail.
                Return Me.valueField
            End Get
            Set(value As CalendarWeekWithinMonthEnum)
                Me.valueField = value
                Me.RaisePropertyChanged("Value")
            End Set
        End Property

        ''' <summary>
        ''' Declared with Implements so code that reaches the object only through
        ''' INotifyPropertyChanged receives the same event the setters raise.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Protected so subclasses can raise the event through it; each call builds new
        ''' PropertyChangedEventArgs carrying only the property name.
        ''' </summary>
        Protected Sub RaisePropertyChanged(propertyName As String)
            ' RaiseEvent does nothing when no handler is attached, so no null check is needed;
            ' handlers run synchronously, before the setter returns.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    '''<remarks/>
    <System.Serializable(), _
      System.Xml.Serialization.XmlInclude(GetType(PublicHoliday)), _
      System.CodeDom.Compiler.GeneratedCode("System.Xml", "4.8.9037.0"), _
      System.Diagnostics.DebuggerStepThrough(), _
      System.ComponentModel.DesignerCategory("code"), _
      System.Xml.Serialization.XmlType(Namespace:="http://datex2.eu/schema/3/common")> _
    Public Class SpecialDay
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' SpecialDay writes its elements in a fixed sequence, Order 0 to 4, and its XmlInclude of
        ''' PublicHoliday lets the serializer accept a PublicHoliday wherever a SpecialDay is
        ''' declared. This Boolean defaults to False and has no matching Specified member, so it is
        ''' always written, and input that lacks the element leaves it False.
        ''' </summary>
        Private intersectWithApplicableDaysField As Boolean

        ''' <summary>
        ''' Holds a wrapper object rather than the bare enumeration; while it is Nothing the
        ''' specialDayType element is left out of the output.
        ''' </summary>
        Private specialDayTypeField As _SpecialDayTypeEnum

        ''' <summary>
        ''' Uses the same wrapper pattern as specialDayType; nothing in this class stops both from
        ''' being set at once.
        ''' </summary>
        Private publicEventField As _PublicEventTypeEnum

        ''' <summary>
        ''' Array of the abstract NamedArea, so each entry must be a concrete subclass, which the
        ''' serializer marks with xsi:type.
        ''' </summary>
        Private namedAreaField() As NamedArea

        ''' <summary>
        ''' Extension object of a type defined elsewhere; its Order of 4 makes it the last
        ''' SpecialDay element, after the namedArea entries.
        ''' </summary>
        Private _specialDayExtensionField As _ExtensionType

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)> _
        Public Property intersectWithApplicableDays() As Boolean
            Get
                Return Me.intersectWithApplicableDaysField
            End Get
            Set(value As Boolean)
                ' The setter never compares the old and new values, so assigning the same value
                ' again still raises PropertyChanged.
                Me.intersectWithApplicableDaysField = value
                Me.RaisePropertyChanged("intersectWithApplicableDays")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)> _
        Public Property specialDayType() As _SpecialDayTypeEnum
            Get
                Return Me.specialDayTypeField
            End Get
            Set(value As _SpecialDayTypeEnum)
                Me.specialDayTypeField = value
                Me.RaisePropertyChanged("specialDayType")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)> _
        Public Property publicEvent() As _PublicEventTypeEnum
            Get
                Return Me.publicEventField
            End Get
            Set(value As _PublicEventTypeEnum)
                Me.publicEventField = value
                Me.RaisePropertyChanged("publicEvent")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("namedArea", IsNullable:=True, Order:=3)> _
        Public Property namedArea() As NamedArea()
            Get
                ' Returns the stored array itself, so changing its entries in place raises no
                ' PropertyChanged; only replacing the whole array does.
                Return Me.namedAreaField
            End Get
            Set(value As NamedArea())
                ' With no wrapping element, each entry becomes a repeated namedArea element at
                ' position 3; IsNullable True writes a Nothing entry as an element marked xsi:nil
                ' instead of dropping it, so the entry count is kept on output.
                Me.namedAreaField = value
                Me.RaisePropertyChanged("namedArea")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)> _
        Public Property _specialDayExtension() As _ExtensionType
            Get
                ' Because every element member of this class gives an Order, the serializer
                ' requires that any element member added later give one as well.
                Return Me._specialDayExtensionField
            End Get
            Set(value As _ExtensionType)
                Me._specialDayExtensionField = value
                Me.RaisePropertyChanged("_specialDayExtension")
            End Set
        End Property

        ''' <summary>
        ''' Declared on SpecialDay only; PublicHoliday raises it through the inherited
        ''' RaisePropertyChanged.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    '''<remarks/>
    <System.Serializable(), _
      System.CodeDom.Compiler.GeneratedCode("System.Xml", "4.8.9037.0"), _
      System.Diagnostics.DebuggerStepThrough(), _
      System.ComponentModel.DesignerCategory("code"), _
      System.Xml.Serialization.XmlType(Namespace:="http://datex2.eu/schema/3/common")> _
    Public Class _SpecialDayTypeEnum
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' Same wrapper shape as _CalendarWeekWithinMonthEnum, but the element text maps to
        ''' SpecialDayTypeEnum; the attribute carries a free string beside it.
        ''' </summary>
        Private _extendedValueField As String

        ''' <summary>
        ''' Defaults to the enum's zero member, so a SpecialDay given this wrapper with no Value
        ''' assigned still writes that member.
        ''' </summary>
        Private valueField As SpecialDayTypeEnum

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
        Public Property Value() As SpecialDayTypeEnum
            Get
                Return Me.valueField
            End Get
            Set(value As SpecialDayTypeEnum)
                Me.valueField = value
                ' Here too the name passed must match the property; renaming either side silently
                ' breaks bindings.
                Me.RaisePropertyChanged("Value")
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    '''<remarks/>
    <System.Serializable(), _
      System.CodeDom.Compiler.GeneratedCode("System.Xml", "4.8.9037.0"), _
      System.Diagnostics.DebuggerStepThrough(), _
      System.ComponentModel.DesignerCategory("code"), _
      System.Xml.Serialization.XmlType(Namespace:="http://datex2.eu/schema/3/common")> _
    Public Class _PublicEventTypeEnum
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' Wraps PublicEventTypeEnum in the same way; SpecialDay.publicEvent holds one instance of
        ''' it.
        ''' </summary>
        Private _extendedValueField As String

        ''' <summary>
        ''' Written as the element's text by member name, like the other wrappers' Value fields.
        ''' </summary>
        Private valueField As PublicEventTypeEnum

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
        Public Property Value() As PublicEventTypeEnum
            Get
                Return Me.valueField
            End Get
            Set(value As PublicEventTypeEnum)
                Me.valueField = value
                Me.RaisePropertyChanged("Value")
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(propertyName As String)
            ' Each wrapper declares its own event and raiser, because the wrappers share no base
            ' class.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    '''<remarks/>
    <System.Serializable(), _
      System.Xml.Serialization.XmlInclude(GetType(NamedArea1)), _
      System.Xml.Serialization.XmlInclude(GetType(NutsNamedArea)), _
      System.Xml.Serialization.XmlInclude(GetType(IsoNamedArea)), _
      System.CodeDom.Compiler.GeneratedCode("System.Xml", "4.8.9037.0"), _
      System.Diagnostics.DebuggerStepThrough(), _
      System.ComponentModel.DesignerCategory("code"), _
      System.Xml.Serialization.XmlType(Namespace:="http://datex2.eu/schema/3/common")> _
    Public MustInherit Class NamedArea
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' NamedArea is MustInherit, so only NamedArea1, NutsNamedArea or IsoNamedArea can be
        ''' created, and its XmlInclude list lets the serializer resolve those types from xsi:type.
        ''' This extension is its only data and is written before any subclass element.
        ''' </summary>
        Private _namedAreaExtensionField As _ExtensionType

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)> _
        Public Property _namedAreaExtension() As _ExtensionType
            Get
                Return Me._namedAreaExtensionField
            End Get
            Set(value As _ExtensionType)
                Me._namedAreaExtensionField = value
                ' Subclasses raise through this same Protected method, so one event serves every
                ' level of the hierarchy.
                Me.RaisePropertyChanged("_namedAreaExtension")
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(propertyName As String)
            ' The sender is Me, so when a subclass property changes, handlers receive the subclass
            ' instance.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    '''<remarks/>
    <System.Serializable(), _
      System.Xml.Serialization.XmlInclude(GetType(NutsNamedArea)), _
      System.Xml.Serialization.XmlInclude(GetType(IsoNamedArea)), _
      System.CodeDom.Compiler.GeneratedCode("System.Xml", "4.8.9037.0"), _
      System.Diagnostics.DebuggerStepThrough(), _
      System.ComponentModel.DesignerCategory("code"), _
      System.Xml.Serialization.XmlType(TypeName:="NamedArea", Namespace:="http://datex2.eu/schema/3/locationReferencing")> _
    Public Class NamedArea1
        Inherits NamedArea

        ''' <summary>
        ''' NamedArea1 maps a location-referencing type whose XML name, set through TypeName, is
        ''' also NamedArea; the 1 suffix keeps the class name apart from the common NamedArea. Its
        ''' own XmlInclude list covers the two deeper subclasses for members typed as NamedArea1.
        ''' areaName holds a MultilingualString whose content is defined elsewhere.
        ''' </summary>
        Private areaNameField As MultilingualString

        ''' <summary>
        ''' A wrapper reference like the others; while it is Nothing the namedAreaType element is
        ''' omitted.
        ''' </summary>
        Private namedAreaTypeField As _NamedAreaTypeEnum

        ''' <summary>
        ''' Plain string with no format check; whatever is assigned is written unchanged as the
        ''' country element.
        ''' </summary>
        Private countryField As String

        ''' <summary>
        ''' A second extension, separate from the inherited _namedAreaExtension; both serialize
        ''' under the element name _namedAreaExtension, and the 1 suffix keeps this property from
        ''' hiding the inherited one.
        ''' </summary>
        Private _namedAreaExtension1Field As _ExtensionType

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)> _
        Public Property areaName() As MultilingualString
            Get
                Return Me.areaNameField
            End Get
            Set(value As MultilingualString)
                Me.areaNameField = value
                ' Calls the RaisePropertyChanged inherited from NamedArea, since NamedArea1
                ' declares no event of its own.
                Me.RaisePropertyChanged("areaName")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)> _
        Public Property namedAreaType() As _NamedAreaTypeEnum
            Get
                Return Me.namedAreaTypeField
            End Get
            Set(value As _NamedAreaTypeEnum)
                Me.namedAreaTypeField = value
                Me.RaisePropertyChanged("namedAreaType")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)> _
        Public Property country() As String
            Get
                Return Me.countryField
            End Get
            Set(value As String)
                Me.countryField = value
                Me.RaisePropertyChanged("country")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("_namedAreaExtension", Order:=3)> _
        Public Property _namedAreaExtension1() As _ExtensionType
            Get
                Return Me._namedAreaExtension1Field
            End Get
            Set(value As _ExtensionType)
                Me._namedAreaExtension1Field = value
                ' The event names the property _namedAreaExtension1, not the XML element name,
                ' because listeners bind to properties.
                Me.RaisePropertyChanged("_namedAreaExtension1")
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.Serializable(), _
      System.CodeDom.Compiler.GeneratedCode("System.Xml", "4.8.9037.0"), _
      System.Diagnostics.DebuggerStepThrough(), _
      System.ComponentModel.DesignerCategory("code"), _
      System.Xml.Serialization.XmlType(Namespace:="http://datex2.eu/schema/3/locationReferencing")> _
    Public Class _NamedAreaTypeEnum
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' Wraps NamedAreaTypeEnum in the location-referencing namespace; NamedArea1.namedAreaType
        ''' holds one instance of it.
        ''' </summary>
        Private _extendedValueField As String

        ''' <summary>
        ''' Defaults to the enum's zero member when never assigned.
        ''' </summary>
        Private valueField As NamedAreaTypeEnum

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
        Public Property Value() As NamedAreaTypeEnum
            Get
                Return Me.valueField
            End Get
            Set(value As NamedAreaTypeEnum)
                Me.valueField = value
                Me.RaisePropertyChanged("Value")
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    '''<remarks/>
    <System.Serializable(), _
      System.CodeDom.Compiler.GeneratedCode("System.Xml", "4.8.9037.0"), _
      System.Diagnostics.DebuggerStepThrough(), _
      System.ComponentModel.DesignerCategory("code"), _
      System.Xml.Serialization.XmlType(Namespace:="http://datex2.eu/schema/3/locationReferencing")> _
    Public Class NutsNamedArea
        Inherits NamedArea1

        ''' <summary>
        ''' NutsNamedArea extends NamedArea1, so a serialized instance carries the NamedArea and
        ''' NamedArea1 elements and then these three in their own Order 0 to 2.
        ''' </summary>
        Private nutsCodeTypeField As _NutsCodeTypeEnum

        ''' <summary>
        ''' Free string; nothing here checks that it agrees with nutsCodeType.
        ''' </summary>
        Private nutsCodeField As String

        ''' <summary>
        ''' Third extension slot in this chain, written after nutsCode.
        ''' </summary>
        Private _nutsNamedAreaExtensionField As _ExtensionType

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)> _
        Public Property nutsCodeType() As _NutsCodeTypeEnum
            Get
                Return Me.nutsCodeTypeField
            End Get
            Set(value As _NutsCodeTypeEnum)
                Me.nutsCodeTypeField = value
                Me.RaisePropertyChanged("nutsCodeType")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)> _
        Public Property nutsCode() As String
            Get
                Return Me.nutsCodeField
            End Get
            Set(value As String)
                Me.nutsCodeField = value
                ' Raised through the method inherited from NamedArea, like every other setter in
                ' this subclass chain.
                Me.RaisePropertyChanged("nutsCode")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)> _
        Public Property _nutsNamedAreaExtension() As _ExtensionType
            Get
                Return Me._nutsNamedAreaExtensionField
            End Get
            Set(value As _ExtensionType)
                Me._nutsNamedAreaExtensionField = value
                Me.RaisePropertyChanged("_nutsNamedAreaExtension")
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.Serializable(), _
      System.CodeDom.Compiler.GeneratedCode("System.Xml", "4.8.9037.0"), _
      System.Diagnostics.DebuggerStepThrough(), _
      System.ComponentModel.DesignerCategory("code"), _
      System.Xml.Serialization.XmlType(Namespace:="http://datex2.eu/schema/3/locationReferencing")> _
    Public Class _NutsCodeTypeEnum
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' Wraps NutsCodeTypeEnum with the same element-text value and optional attribute as the
        ''' other wrappers.
        ''' </summary>
        Private _extendedValueField As String

        ''' <summary>
        ''' Holds the enum's zero member until a value is assigned.
        ''' </summary>
        Private valueField As NutsCodeTypeEnum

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
        Public Property Value() As NutsCodeTypeEnum
            Get
                Return Me.valueField
            End Get
            Set(value As NutsCodeTypeEnum)
                Me.valueField = value
                Me.RaisePropertyChanged("Value")
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    '''<remarks/>
    <System.Serializable(), _
      System.CodeDom.Compiler.GeneratedCode("System.Xml", "4.8.9037.0"), _
      System.Diagnostics.DebuggerStepThrough(), _
      System.ComponentModel.DesignerCategory("code"), _
      System.Xml.Serialization.XmlType(Namespace:="http://datex2.eu/schema/3/locationReferencing")> _
    Public Class IsoNamedArea
        Inherits NamedArea1

        ''' <summary>
        ''' IsoNamedArea is the sibling of NutsNamedArea under NamedArea1; one object is one class
        ''' or the other, so it cannot carry both code schemes at once.
        ''' </summary>
        Private subdivisionTypeField As _SubdivisionTypeEnum

        ''' <summary>
        ''' Stored as given; matching it with subdivisionType is left to callers.
        ''' </summary>
        Private subdivisionCodeField As String

        ''' <summary>
        ''' Written last among this class's elements, after subdivisionCode.
        ''' </summary>
        Private _isoNamedAreaExtensionField As _ExtensionType

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)> _
        Public Property subdivisionType() As _SubdivisionTypeEnum
            Get
                Return Me.subdivisionTypeField
            End Get
            Set(value As _SubdivisionTypeEnum)
                Me.subdivisionTypeField = value
                Me.RaisePropertyChanged("subdivisionType")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)> _
        Public Property subdivisionCode() As String
            Get
                Return Me.subdivisionCodeField
            End Get
            Set(value As String)
                Me.subdivisionCodeField = value
                ' The string matches the property name, as the event's consumers require.
                Me.RaisePropertyChanged("subdivisionCode")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)> _
        Public Property _isoNamedAreaExtension() As _ExtensionType
            Get
                Return Me._isoNamedAreaExtensionField
            End Get
            Set(value As _ExtensionType)
                Me._isoNamedAreaExtensionField = value
                Me.RaisePropertyChanged("_isoNamedAreaExtension")
            End Set
        End Property
    End Class

    '''<remarks/>
    <System.Serializable(), _
      System.CodeDom.Compiler.GeneratedCode("System.Xml", "4.8.9037.0"), _
      System.Diagnostics.DebuggerStepThrough(), _
      System.ComponentModel.DesignerCategory("code"), _
      System.Xml.Serialization.XmlType(Namespace:="http://datex2.eu/schema/3/locationReferencing")> _
    Public Class _SubdivisionTypeEnum
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' Wraps SubdivisionTypeEnum in the location-referencing namespace for
        ''' IsoNamedArea.subdivisionType.
        ''' </summary>
        Private _extendedValueField As String

        ''' <summary>
        ''' Never Nothing, being an enumeration; an unset wrapper writes the zero member.
        ''' </summary>
        Private valueField As SubdivisionTypeEnum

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
        Public Property Value() As SubdivisionTypeEnum
            Get
                Return Me.valueField
            End Get
            Set(value As SubdivisionTypeEnum)
                Me.valueField = value
                Me.RaisePropertyChanged("Value")
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(propertyName As String)
            ' Same synchronous raise as the other wrappers; nothing happens when no handler is
            ' attached.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    '''<remarks/>
    <System.Serializable(), _
      System.CodeDom.Compiler.GeneratedCode("System.Xml", "4.8.9037.0"), _
      System.Diagnostics.DebuggerStepThrough(), _
      System.ComponentModel.DesignerCategory("code"), _
      System.Xml.Serialization.XmlType(Namespace:="http://datex2.eu/schema/3/common")> _
    Public Class PublicHoliday
        Inherits SpecialDay

        ''' <summary>
        ''' PublicHoliday extends SpecialDay, so it carries the five SpecialDay elements followed by
        ''' its name and extension; SpecialDay's XmlInclude lets it appear wherever a SpecialDay is
        ''' declared. The name is a MultilingualString defined elsewhere.
        ''' </summary>
        Private publicHolidayNameField As MultilingualString

        ''' <summary>
        ''' Extension slot separate from the inherited _specialDayExtension, so the two can hold
        ''' different objects.
        ''' </summary>
        Private _publicHolidayExtensionField As _ExtensionType

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)> _
        Public Property publicHolidayName() As MultilingualString
            Get
                Return Me.publicHolidayNameField
            End Get
            Set(value As MultilingualString)
                Me.publicHolidayNameField = value
                ' Uses RaisePropertyChanged inherited from SpecialDay, because this class declares
                ' no event of its own.
                Me.RaisePropertyChanged("publicHolidayName")
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)> _
        Public Property _publicHolidayExtension() As _ExtensionType
            Get
                Return Me._publicHolidayExtensionField
            End Get
            Set(value As _ExtensionType)
                Me._publicHolidayExtensionField = value
                ' Listeners of SpecialDay's event receive this name along with the inherited
                ' property names.
                Me.RaisePropertyChanged("_publicHolidayExtension")
            End Set
        End Property
    End Class
End Namespace
