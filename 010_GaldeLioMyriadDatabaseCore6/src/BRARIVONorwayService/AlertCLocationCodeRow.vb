' Holds one row of an AlertC location code table as a plain data class that XmlSerializer reads
' and writes in the DATEX II location code table extension namespace. Each public property wraps
' one private field. Its setter stores the value first and then raises PropertyChanged with the
' property's own name. The Order values 0 through 18 fix the sequence of child elements in the
' XML. AlertCLocationCodeTable carries these rows as its repeated alertCLocationCodeRow elements.
' Nothing in the class validates or converts values, so numeric codes stay as text.
Namespace BRARIVONorwayService

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9037.0"),
     System.SerializableAttribute(),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://datex2.eu/schema/3/alertCLocationCodeTableExtension")>
    Public Class AlertCLocationCodeRow
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' The value is text but mapped to xsd:integer, so it is written exactly as stored; this
        ''' class does nothing to check that the text is numeric.
        ''' </summary>
        Private locationCodeField As String

        ''' <summary>
        ''' Enum fields are value types, so an unset typeClass holds the enum's zero value. With no
        ''' matching Specified member, it is still written on serialization.
        ''' </summary>
        Private typeClassField As _LocationCodeClassTypeEnum

        Private typeCodeField As String

        Private subTypeCodeField As String

        Private alertCLocationCodeRoadNameField As String

        Private firstNameField As String

        Private secondNameField As String

        Private areaReferenceField As String

        Private linearReferenceField As String

        Private negativeOffsetField As String

        Private positiveOffsetField As String

        Private alertCLocationCodeRoadNumberField As String

        Private junctionNumberField As String

        Private remoteTargetNegativeOffsetField As String

        Private remoteTargetPositiveOffsetField As String

        ''' <summary>
        ''' Like typeClass, type and subType are enums that are always serialized, even when never
        ''' set.
        ''' </summary>
        Private typeField As _LocationCodeTypeEnum

        Private subTypeField As _LocationCodeSubTypeEnum

        ''' <summary>
        ''' The only nested object in the row; it stays Nothing until assigned.
        ''' </summary>
        Private pointCoordinatesField As PointCoordinates

        Private _alertCLocationCodeRowExtensionField As _ExtensionType

        ''' <summary>
        ''' Every serialized member carries an Order, and XmlSerializer rejects a type where only
        ''' some members have one, so a new property needs an Order as well.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="integer", Order:=0)>
        Public Property locationCode() As String
            Get
                Return Me.locationCodeField
            End Get
            Set(value As String)
                ' The field is assigned before the event fires, so a handler that reads
                ' locationCode already sees the new value. The event fires even when the value is
                ' unchanged.
                Me.locationCodeField = value
                Me.RaisePropertyChanged("locationCode")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=1)>
        Public Property typeClass() As _LocationCodeClassTypeEnum
            Get
                Return Me.typeClassField
            End Get
            Set(value As _LocationCodeClassTypeEnum)
                Me.typeClassField = value
                Me.RaisePropertyChanged("typeClass")
            End Set
        End Property

        ''' <summary>
        ''' typeCode uses the same text-for-integer mapping as locationCode. For example, setting
        ''' "3" writes a typeCode element holding 3, third in the row after locationCode and
        ''' typeClass.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="integer", Order:=2)>
        Public Property typeCode() As String
            Get
                Return Me.typeCodeField
            End Get
            Set(value As String)
                Me.typeCodeField = value
                Me.RaisePropertyChanged("typeCode")
            End Set
        End Property

        ''' <summary>
        ''' subTypeCode sits at Order 3, directly after typeCode, and is likewise integer text with
        ''' no range check.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="integer", Order:=3)>
        Public Property subTypeCode() As String
            Get
                Return Me.subTypeCodeField
            End Get
            Set(value As String)
                Me.subTypeCodeField = value
                Me.RaisePropertyChanged("subTypeCode")
            End Set
        End Property

        ''' <summary>
        ''' A Nothing string is left out of the XML rather than written as an empty element, because
        ''' IsNullable is not set here.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=4)>
        Public Property alertCLocationCodeRoadName() As String
            Get
                Return Me.alertCLocationCodeRoadNameField
            End Get
            Set(value As String)
                Me.alertCLocationCodeRoadNameField = value
                Me.RaisePropertyChanged("alertCLocationCodeRoadName")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=5)>
        Public Property firstName() As String
            Get
                Return Me.firstNameField
            End Get
            Set(value As String)
                Me.firstNameField = value
                Me.RaisePropertyChanged("firstName")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=6)>
        Public Property secondName() As String
            Get
                Return Me.secondNameField
            End Get
            Set(value As String)
                Me.secondNameField = value
                Me.RaisePropertyChanged("secondName")
            End Set
        End Property

        ''' <summary>
        ''' areaReference and linearReference hold integer text only; nothing in this class resolves
        ''' them against other rows.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="integer", Order:=7)>
        Public Property areaReference() As String
            Get
                Return Me.areaReferenceField
            End Get
            Set(value As String)
                Me.areaReferenceField = value
                Me.RaisePropertyChanged("areaReference")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(DataType:="integer", Order:=8)>
        Public Property linearReference() As String
            Get
                Return Me.linearReferenceField
            End Get
            Set(value As String)
                Me.linearReferenceField = value
                Me.RaisePropertyChanged("linearReference")
            End Set
        End Property

        ''' <summary>
        ''' These two offsets are mapped to xsd:integer, unlike the remote-target offsets at Order
        ''' 13 and 14, which are plain strings. All four are Strings in .NET.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="integer", Order:=9)>
        Public Property negativeOffset() As String
            Get
                Return Me.negativeOffsetField
            End Get
            Set(value As String)
                Me.negativeOffsetField = value
                Me.RaisePropertyChanged("negativeOffset")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(DataType:="integer", Order:=10)>
        Public Property positiveOffset() As String
            Get
                Return Me.positiveOffsetField
            End Get
            Set(value As String)
                Me.positiveOffsetField = value
                Me.RaisePropertyChanged("positiveOffset")
            End Set
        End Property

        ''' <summary>
        ''' Road and junction numbers carry no DataType, so they serialize as plain xsd:string text
        ''' and are not restricted to digits.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=11)>
        Public Property alertCLocationCodeRoadNumber() As String
            Get
                Return Me.alertCLocationCodeRoadNumberField
            End Get
            Set(value As String)
                Me.alertCLocationCodeRoadNumberField = value
                Me.RaisePropertyChanged("alertCLocationCodeRoadNumber")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=12)>
        Public Property junctionNumber() As String
            Get
                Return Me.junctionNumberField
            End Get
            Set(value As String)
                Me.junctionNumberField = value
                Me.RaisePropertyChanged("junctionNumber")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=13)>
        Public Property remoteTargetNegativeOffset() As String
            Get
                Return Me.remoteTargetNegativeOffsetField
            End Get
            Set(value As String)
                Me.remoteTargetNegativeOffsetField = value
                Me.RaisePropertyChanged("remoteTargetNegativeOffset")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=14)>
        Public Property remoteTargetPositiveOffset() As String
            Get
                Return Me.remoteTargetPositiveOffsetField
            End Get
            Set(value As String)
                Me.remoteTargetPositiveOffsetField = value
                Me.RaisePropertyChanged("remoteTargetPositiveOffset")
            End Set
        End Property

        ''' <summary>
        ''' The names type and subType become the XML element names as they stand. The row also
        ''' keeps the integer-text typeCode and subTypeCode, and nothing here keeps the two pairs
        ''' consistent.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=15)>
        Public Property type() As _LocationCodeTypeEnum
            Get
                Return Me.typeField
            End Get
            Set(value As _LocationCodeTypeEnum)
                Me.typeField = value
                Me.RaisePropertyChanged("type")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Order:=16)>
        Public Property subType() As _LocationCodeSubTypeEnum
            Get
                Return Me.subTypeField
            End Get
            Set(value As _LocationCodeSubTypeEnum)
                Me.subTypeField = value
                Me.RaisePropertyChanged("subType")
            End Set
        End Property

        ''' <summary>
        ''' This is a reference property, so leaving it as Nothing leaves out the pointCoordinates
        ''' element entirely.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=17)>
        Public Property pointCoordinates() As PointCoordinates
            Get
                Return Me.pointCoordinatesField
            End Get
            Set(value As PointCoordinates)
                Me.pointCoordinatesField = value
                Me.RaisePropertyChanged("pointCoordinates")
            End Set
        End Property

        ''' <summary>
        ''' It is last in the sequence at Order 18, so any extension content is written after every
        ''' standard element of the row.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Order:=18)>
        Public Property _alertCLocationCodeRowExtension() As _ExtensionType
            Get
                Return Me._alertCLocationCodeRowExtensionField
            End Get
            Set(value As _ExtensionType)
                Me._alertCLocationCodeRowExtensionField = value
                Me.RaisePropertyChanged("_alertCLocationCodeRowExtension")
            End Set
        End Property

        ''' <summary>
        ''' Every setter raises this event. With no subscribers, RaiseEvent does nothing, so
        ''' deserialization works without any handlers attached.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' It is protected so subclasses can raise notifications for their own members. The name
        ''' passed must match the property name exactly, because listeners compare strings; renaming
        ''' a property means updating its literal too.
        ''' </summary>
        Protected Sub RaisePropertyChanged(propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

End Namespace
