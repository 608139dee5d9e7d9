' Maps the XML elements of a time schedule to .NET objects that XmlSerializer can read and write,
' all in one common XML namespace. OverallPeriod holds a start, an optional end and lists of valid
' and exception Period entries. Each Period can narrow itself with recurring times of day,
' day/week/month patterns and special days. The underscore-prefixed Enum classes carry a typed
' value as element text plus an optional free-text attribute. Every property setter stores the
' value and then raises PropertyChanged with the property's name, so listeners see each
' assignment, even one that repeats the current value.
Imports System.Xml.Serialization

Namespace BRARIVONorwayService
    ''' <summary>
    ''' Root of a schedule; the serializer writes its elements in the Order numbers set on each
    ''' property, 0 to 4. Once one member sets Order, XmlSerializer requires it on every serialized
    ''' member of the class.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),
     System.SerializableAttribute(),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class OverallPeriod
        Implements System.ComponentModel.INotifyPropertyChanged
        ''' <summary>
        ''' Has no companion Specified flag, so this element is always written; an unset instance
        ''' writes Date's default value, midnight of 1 January in year 1.
        ''' </summary>
        Private overallStartTimeField As Date
        Private overallEndTimeField As Date
        ''' <summary>
        ''' XmlSerializer writes overallEndTime only while this flag is True, and sets it True when
        ''' the element is read. Assigning overallEndTime alone leaves the flag unchanged, so
        ''' callers must set both. Example: with the flag False, the output is overallStartTime
        ''' followed directly by any validPeriod elements.
        ''' </summary>
        Private overallEndTimeFieldSpecified As Boolean
        ''' <summary>
        ''' validPeriod and exceptionPeriod map to repeated elements placed directly inside the
        ''' parent, with no wrapping list element; a Nothing array writes no element at all.
        ''' </summary>
        Private validPeriodField() As Period
        Private exceptionPeriodField() As Period
        ''' <summary>
        ''' Extension data typed by _ExtensionType; being a reference type, it is omitted when
        ''' Nothing, so it needs no Specified flag.
        ''' </summary>
        Private _overallPeriodExtensionField As _ExtensionType
        ''' <summary>
        ''' Raising needs no handler: RaiseEvent does nothing when nobody has subscribed.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>
        Public Property overallStartTime() As Date
            Get
                Return Me.overallStartTimeField
            End Get
            Set
                ' The field is assigned before the event is raised, so a handler that reads the
                ' property sees the new value; every setter in this file keeps that order.
                Me.overallStartTimeField = value
                Me.RaisePropertyChanged("overallStartTime")
            End Set
        End Property
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>
        Public Property overallEndTime() As Date
            Get
                Return Me.overallEndTimeField
            End Get
            Set
                Me.overallEndTimeField = value
                Me.RaisePropertyChanged("overallEndTime")
            End Set
        End Property
        ''' <summary>
        ''' XmlIgnore keeps the flag itself out of the XML; the serializer finds it by the member
        ''' name plus "Specified".
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property overallEndTimeSpecified() As Boolean
            Get
                Return Me.overallEndTimeFieldSpecified
            End Get
            Set
                Me.overallEndTimeFieldSpecified = value
                Me.RaisePropertyChanged("overallEndTimeSpecified")
            End Set
        End Property
        ''' <summary>
        ''' IsNullable lets a Nothing entry inside the array be written as an empty element marked
        ''' xsi:nil instead of being dropped, and read back as Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("validPeriod", IsNullable:=True, Order:=2)>
        Public Property validPeriod() As Period()
            Get
                Return Me.validPeriodField
            End Get
            Set
                Me.validPeriodField = value
                Me.RaisePropertyChanged("validPeriod")
            End Set
        End Property
        ''' <summary>
        ''' Same layout as validPeriod; Order 3 places every exceptionPeriod after all validPeriod
        ''' elements.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("exceptionPeriod", IsNullable:=True, Order:=3)>
        Public Property exceptionPeriod() As Period()
            Get
                Return Me.exceptionPeriodField
            End Get
            Set
                Me.exceptionPeriodField = value
                Me.RaisePropertyChanged("exceptionPeriod")
            End Set
        End Property
        ''' <summary>
        ''' Last in the sequence, so an extension element must follow every period element in
        ''' incoming XML.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>
        Public Property _overallPeriodExtension() As _ExtensionType
            Get
                Return Me._overallPeriodExtensionField
            End Get
            Set
                Me._overallPeriodExtensionField = value
                Me.RaisePropertyChanged("_overallPeriodExtension")
            End Set
        End Property
        ''' <summary>
        ''' Builds fresh event arguments on each call. The name is passed as a string literal, so
        ''' renaming a property also means changing the string in its setter.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    ''' <summary>
    ''' One span bounded by optional start and end instants, optionally restricted by recurring
    ''' patterns; OverallPeriod uses this type both for periods that apply and for exceptions.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),
     System.SerializableAttribute(),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class Period
        Implements System.ComponentModel.INotifyPropertyChanged
        Private startOfPeriodField As Date
        ''' <summary>
        ''' Both bounds carry Specified flags, so a Period may be open at either end or have no
        ''' bound at all; a bound is written only when its flag is True.
        ''' </summary>
        Private startOfPeriodFieldSpecified As Boolean
        Private endOfPeriodField As Date
        Private endOfPeriodFieldSpecified As Boolean
        ''' <summary>
        ''' Written only when not Nothing; being a reference type, it needs no flag.
        ''' </summary>
        Private periodNameField As MultilingualString
        ''' <summary>
        ''' The three recurring arrays follow in Order 3, 4 and 5; each repeats its element directly
        ''' under the period.
        ''' </summary>
        Private recurringTimePeriodOfDayField() As TimePeriodOfDay
        Private recurringDayWeekMonthPeriodField() As DayWeekMonth
        Private recurringSpecialDayField() As SpecialDay
        Private _periodExtensionField As _ExtensionType
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Setting startOfPeriod does not set startOfPeriodSpecified, so without the flag a newly
        ''' assigned start is not written.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=0)>
        Public Property startOfPeriod() As Date
            Get
                Return Me.startOfPeriodField
            End Get
            Set
                Me.startOfPeriodField = value
                Me.RaisePropertyChanged("startOfPeriod")
            End Set
        End Property
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property startOfPeriodSpecified() As Boolean
            Get
                Return Me.startOfPeriodFieldSpecified
            End Get
            Set
                Me.startOfPeriodFieldSpecified = value
                Me.RaisePropertyChanged("startOfPeriodSpecified")
            End Set
        End Property
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>
        Public Property endOfPeriod() As Date
            Get
                Return Me.endOfPeriodField
            End Get
            Set
                Me.endOfPeriodField = value
                Me.RaisePropertyChanged("endOfPeriod")
            End Set
        End Property
        <System.Xml.Serialization.XmlIgnoreAttribute()>
        Public Property endOfPeriodSpecified() As Boolean
            Get
                Return Me.endOfPeriodFieldSpecified
            End Get
            Set
                Me.endOfPeriodFieldSpecified = value
                Me.RaisePropertyChanged("endOfPeriodSpecified")
            End Set
        End Property
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>
        Public Property periodName() As MultilingualString
            Get
                Return Me.periodNameField
            End Get
            Set
                Me.periodNameField = value
                Me.RaisePropertyChanged("periodName")
            End Set
        End Property
        <System.Xml.Serialization.XmlElementAttribute("recurringTimePeriodOfDay", IsNullable:=True, Order:=3)>
        Public Property recurringTimePeriodOfDay() As TimePeriodOfDay()
            Get
                Return Me.recurringTimePeriodOfDayField
            End Get
            Set
                Me.recurringTimePeriodOfDayField = value
                Me.RaisePropertyChanged("recurringTimePeriodOfDay")
            End Set
        End Property
        ''' <summary>
        ''' Items are declared as DayWeekMonth but may be the subclasses registered by XmlInclude on
        ''' that class; those are written with an xsi:type attribute naming the subclass.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("recurringDayWeekMonthPeriod", IsNullable:=True, Order:=4)>
        Public Property recurringDayWeekMonthPeriod() As DayWeekMonth()
            Get
                Return Me.recurringDayWeekMonthPeriodField
            End Get
            Set
                Me.recurringDayWeekMonthPeriodField = value
                Me.RaisePropertyChanged("recurringDayWeekMonthPeriod")
            End Set
        End Property
        <System.Xml.Serialization.XmlElementAttribute("recurringSpecialDay", IsNullable:=True, Order:=5)>
        Public Property recurringSpecialDay() As SpecialDay()
            Get
                Return Me.recurringSpecialDayField
            End Get
            Set
                Me.recurringSpecialDayField = value
                Me.RaisePropertyChanged("recurringSpecialDay")
            End Set
        End Property
        ''' <summary>
        ''' Order 6 puts the extension after all recurring arrays.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=6)>
        Public Property _periodExtension() As _ExtensionType
            Get
                Return Me._periodExtensionField
            End Get
            Set
                Me._periodExtensionField = value
                Me.RaisePropertyChanged("_periodExtension")
            End Set
        End Property
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    ''' <summary>
    ''' A daily window given by a start and an end time.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),
     System.SerializableAttribute(),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class TimePeriodOfDay
        Implements System.ComponentModel.INotifyPropertyChanged
        ''' <summary>
        ''' Neither time has a Specified flag, so both are always written, using the default Date
        ''' when unset.
        ''' </summary>
        Private startTimeOfPeriodField As Date
        Private endTimeOfPeriodField As Date
        Private _timePeriodOfDayExtensionField As _ExtensionType
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' DataType "time" makes the serializer write only the time-of-day part of the Date. The
        ''' date part is not stored in the XML, so it does not survive a round trip.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="time", Order:=0)>
        Public Property startTimeOfPeriod() As Date
            Get
                Return Me.startTimeOfPeriodField
            End Get
            Set
                Me.startTimeOfPeriodField = value
                Me.RaisePropertyChanged("startTimeOfPeriod")
            End Set
        End Property
        <System.Xml.Serialization.XmlElementAttribute(DataType:="time", Order:=1)>
        Public Property endTimeOfPeriod() As Date
            Get
                Return Me.endTimeOfPeriodField
            End Get
            Set
                Me.endTimeOfPeriodField = value
                Me.RaisePropertyChanged("endTimeOfPeriod")
            End Set
        End Property
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>
        Public Property _timePeriodOfDayExtension() As _ExtensionType
            Get
                Return Me._timePeriodOfDayExtensionField
            End Get
            Set
                Me._timePeriodOfDayExtensionField = value
                Me.RaisePropertyChanged("_timePeriodOfDayExtension")
            End Set
        End Property
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    ''' <summary>
    ''' Selects days of the week and months of the year. The XmlInclude attributes register the two
    ''' subclasses, so the serializer accepts them wherever a DayWeekMonth is declared.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),
     System.SerializableAttribute(),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common"),
     System.Xml.Serialization.XmlIncludeAttribute(GetType(InstanceOfDayWithinMonth)),
     System.Xml.Serialization.XmlIncludeAttribute(GetType(CalendarWeekWithinMonth))>
    Public Class DayWeekMonth
        Implements System.ComponentModel.INotifyPropertyChanged
        ''' <summary>
        ''' Each entry is a wrapper object rather than a bare enum, so it can carry an
        ''' _extendedValue attribute next to its value.
        ''' </summary>
        Private applicableDayField() As _DayEnum
        Private applicableMonthField() As _MonthOfYearEnum
        Private _dayWeekMonthExtensionField As _ExtensionType
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        <System.Xml.Serialization.XmlElementAttribute("applicableDay", IsNullable:=True, Order:=0)>
        Public Property applicableDay() As _DayEnum()
            Get
                Return Me.applicableDayField
            End Get
            Set
                Me.applicableDayField = value
                Me.RaisePropertyChanged("applicableDay")
            End Set
        End Property
        ''' <summary>
        ''' Null entries become xsi:nil elements, as with applicableDay.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("applicableMonth", IsNullable:=True, Order:=1)>
        Public Property applicableMonth() As _MonthOfYearEnum()
            Get
                Return Me.applicableMonthField
            End Get
            Set
                Me.applicableMonthField = value
                Me.RaisePropertyChanged("applicableMonth")
            End Set
        End Property
        <System.Xml.Serialization.XmlElementAttribute(Order:=2)>
        Public Property _dayWeekMonthExtension() As _ExtensionType
            Get
                Return Me._dayWeekMonthExtensionField
            End Get
            Set
                Me._dayWeekMonthExtensionField = value
                Me.RaisePropertyChanged("_dayWeekMonthExtension")
            End Set
        End Property
        ''' <summary>
        ''' Protected, so InstanceOfDayWithinMonth and CalendarWeekWithinMonth, which declare no
        ''' event of their own, raise this class's PropertyChanged for their properties.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    ''' <summary>
    ''' Wraps one DayEnum value: the value becomes the element's text, and _extendedValue becomes an
    ''' attribute on the same element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),
     System.SerializableAttribute(),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class _DayEnum
        Implements System.ComponentModel.INotifyPropertyChanged
        Private _extendedValueField As String
        Private valueField As DayEnum
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Written as an attribute only when not Nothing.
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
        ''' XmlText puts the enum in the element's character content; element text that maps to no
        ''' DayEnum member makes deserialization fail.
        ''' </summary>
        <System.Xml.Serialization.XmlTextAttribute()>
        Public Property Value() As DayEnum
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
                Me.RaisePropertyChanged("Value")
            End Set
        End Property
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    ''' <summary>
    ''' Same shape as _DayEnum, for MonthOfYearEnum values.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),
     System.SerializableAttribute(),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class _MonthOfYearEnum
        Implements System.ComponentModel.INotifyPropertyChanged
        Private _extendedValueField As String
        Private valueField As MonthOfYearEnum
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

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
        ''' Element text must map to a MonthOfYearEnum member or reading fails.
        ''' </summary>
        <System.Xml.Serialization.XmlTextAttribute()>
        Public Property Value() As MonthOfYearEnum
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
                Me.RaisePropertyChanged("Value")
            End Set
        End Property
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    ''' <summary>
    ''' Extends DayWeekMonth: the base class's elements are written first, followed by this class's
    ''' own elements in its Order 0 and 1.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),
     System.SerializableAttribute(),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class InstanceOfDayWithinMonth
        Inherits DayWeekMonth
        ''' <summary>
        ''' The fields are held here, while change notification comes from the base class's event.
        ''' </summary>
        Private applicableInstanceOfDayWithinMonthField() As _InstanceOfDayEnum
        Private _instanceOfDayWithinMonthExtensionField As _ExtensionType

        ''' <summary>
        ''' Unlike the base arrays, this has no IsNullable setting, so a Nothing entry produces no
        ''' element rather than an xsi:nil one.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("applicableInstanceOfDayWithinMonth", Order:=0)>
        Public Property applicableInstanceOfDayWithinMonth() As _InstanceOfDayEnum()
            Get
                Return Me.applicableInstanceOfDayWithinMonthField
            End Get
            Set
                Me.applicableInstanceOfDayWithinMonthField = value
                ' Calls the inherited protected method, so listeners subscribe to the event
                ' declared on DayWeekMonth.
                Me.RaisePropertyChanged("applicableInstanceOfDayWithinMonth")
            End Set
        End Property
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>
        Public Property _instanceOfDayWithinMonthExtension() As _ExtensionType
            Get
                Return Me._instanceOfDayWithinMonthExtensionField
            End Get
            Set
                Me._instanceOfDayWithinMonthExtensionField = value
                Me.RaisePropertyChanged("_instanceOfDayWithinMonthExtension")
            End Set
        End Property
    End Class
    ''' <summary>
    ''' Same pattern as _DayEnum, wrapping an InstanceOfDayEnum value with an optional
    ''' _extendedValue attribute.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),
     System.SerializableAttribute(),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class _InstanceOfDayEnum
        Implements System.ComponentModel.INotifyPropertyChanged
        Private _extendedValueField As String
        Private valueField As InstanceOfDayEnum
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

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
        ''' Element text must map to an InstanceOfDayEnum member or reading fails.
        ''' </summary>
        <System.Xml.Serialization.XmlTextAttribute()>
        Public Property Value() As InstanceOfDayEnum
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
                Me.RaisePropertyChanged("Value")
            End Set
        End Property
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    ''' <summary>
    ''' The other DayWeekMonth subclass, with the same layout as InstanceOfDayWithinMonth: base
    ''' elements first, then its own two.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),
     System.SerializableAttribute(),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://datex2.eu/schema/3/common")>
    Public Class CalendarWeekWithinMonth
        Inherits DayWeekMonth
        Private applicableCalenderWeekWithinMonthField() As _CalendarWeekWithinMonthEnum
        Private _calendarWeekWithinMonthExtensionField As _ExtensionType

        ''' <summary>
        ''' The element name string in this attribute is what incoming XML must match, spelled
        ''' applicableCalenderWeekWithinMonth as given; renaming the property alone would not change
        ''' it.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("applicableCalenderWeekWithinMonth", Order:=0)>
        Public Property applicableCalenderWeekWithinMonth() As _CalendarWeekWithinMonthEnum()
            Get
                Return Me.applicableCalenderWeekWithinMonthField
            End Get
            Set
                Me.applicableCalenderWeekWithinMonthField = value
                Me.RaisePropertyChanged("applicableCalenderWeekWithinMonth")
            End Set
        End Property
        ''' <summary>
        ''' Written after the week entries and omitted when Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>
        Public Property _calendarWeekWithinMonthExtension() As _ExtensionType
            Get
                Return Me._calendarWeekWithinMonthExtensionField
            End Get
            Set
                Me._calendarWeekWithinMonthExtensionField = value
                Me.RaisePropertyChanged("_calendarWeekWithinMonthExtension")
            End Set
        End Property
    End Class

End Namespace
