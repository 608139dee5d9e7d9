Imports System.Runtime.Serialization
Imports GaldeLio.MyriadCore6

''' <summary>
''' A simplified item attribute - used to exchange attributes between objects
''' </summary>
''' <remarks></remarks>
<DataContract()>
Public Class SimpleItemAttribute

    ''' <summary>
    ''' Not a data member itself. It is serialised through AttributeTypeSerializer as the integer
    ''' "Type".
    ''' </summary>
    Public Property AttributeType() As AttributeTypeInfo.AttributesTypeEnum

    ''' <summary>
    ''' With EmitDefaultValue False a zero type is omitted. Zero is not an AttributesTypeEnum value,
    ''' so only unset types are left out.
    ''' </summary>
    <DataMember(EmitDefaultValue:=False, Name:="Type", Order:=1)>
    Private Property AttributeTypeSerializer() As Integer
        Get
            Return Me.AttributeType
        End Get
        Set(value As Integer)
            ' The integer is cast without a range check, so unknown numbers are kept.
            Me.AttributeType = value
        End Set
    End Property

    ''' <summary>
    ''' The attribute code
    ''' </summary>
    ''' <remarks></remarks>
    <DataMember(EmitDefaultValue:=False, Name:="Number", Order:=3)>
    Public Property AttributeNumber As Integer

    ''' <summary>
    ''' The category an attribute of type Category stands for: its number.
    ''' </summary>
    Public ReadOnly Property ItemCategoryId As Integer
        Get
            Return AttributeNumber
        End Get
    End Property

    ''' <summary>
    ''' True for an entry that tests presence rather than one number: 0 stands for "none of this
    ''' type" and -1 for "any of this type".
    ''' </summary>
    Public ReadOnly Property IsPresence As Boolean
        Get
            Return AttributeNumber <= 0
        End Get
    End Property

    ''' <summary>
    ''' True for an entry that names one attribute of the station's list by its number: the
    ''' opposite of IsPresence.
    ''' </summary>
    Public ReadOnly Property IsSimpleAttribute As Boolean
        Get
            Return Not IsPresence
        End Get
    End Property

    Public ReadOnly Property IsCategoryAttribute As Boolean
        Get
            Return AttributeType = AttributeTypeInfo.AttributesTypeEnum.Category
        End Get
    End Property

    Sub New()

    End Sub
End Class
''' <summary>
''' Extends the Simple attribute to also includes an Item Type
''' </summary>
''' <remarks></remarks>
<DataContract()>
Public Class SimpleItemAttributeWithItemType
    Inherits SimpleItemAttribute

    ''' <summary>
    ''' The type of item (EG Jingle, Spot, Intro, Song)
    ''' </summary>
    ''' <remarks></remarks>
    <DataMember(EmitDefaultValue:=False, Name:="IType", Order:=0)>
    Public Property ItemType As MediaItemTypes


    Sub New()

    End Sub
End Class
