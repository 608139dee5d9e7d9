' Holds one attribute assignment on a media item. It extends SimpleItemAttribute, which supplies
' AttributeType and AttributeNumber, with a station, an index, a level and three scheduling
' values. The object round-trips through data-contract serialisation, where zero values are
' omitted, and through XML. GetXml writes station, type and index as XML attributes and the rest
' as child elements, and SetXml reads the same names back. Equality and hashing look at station,
' type, number and the scheduling values, but not at index or level.
Imports System.Runtime.Serialization
Imports System.Xml.Linq
Imports NodaTime
Imports GaldeLio.MyriadCore6

''' <summary>
''' The Order values put StationId first, then ThrowDepth, Index, ThrowCount, Level and InPacket.
''' Because EmitDefaultValue is False, each of these is left out when it is 0.
''' </summary>
<DataContract>
Public Class ItemAttribute
    Inherits SimpleItemAttribute
    Implements IEquatable(Of ItemAttribute)

#Region "Item Attribute Properties"

    Private _StationId As Integer
    ''' <summary>
    ''' StationId 
    ''' </summary>
    <DataMember(EmitDefaultValue:=False, Order:=0)>
    Public Property StationId As Integer
        Get
            Return _StationId
        End Get
        Set(value As Integer)
            _StationId = value
        End Set
    End Property

    Private _AttributeIndex As Integer
    ''' <summary>
    ''' Index number of the attribute 
    ''' </summary>
    <DataMember(Name:="Index", EmitDefaultValue:=False, Order:=2)>
    Public Property AttributeIndex As Integer
        Get
            Return _AttributeIndex
        End Get
        Set(value As Integer)
            _AttributeIndex = value
        End Set
    End Property

    Private _AttributeLevel As Integer
    ''' <summary>
    ''' Index Level of the attribute 
    ''' </summary>
    <DataMember(Name:="Level", EmitDefaultValue:=False, Order:=4)>
    Public Property AttributeLevel As Integer
        Get
            Return _AttributeLevel
        End Get
        Set(value As Integer)
            _AttributeLevel = value
        End Set
    End Property

    ''' <summary>
    ''' Both 0 and 100 are treated as "not worth writing" by ShouldSerializeThrowDepth below.
    ''' </summary>
    Private _ThrowDepth As Integer
    ''' <summary>
    ''' Throw Depth (Scheduling) in %
    ''' </summary>
    <DataMember(Name:="ThrowDepth", EmitDefaultValue:=False, Order:=1)>
    Public Property ThrowDepth As Integer
        Get
            Return _ThrowDepth
        End Get
        Set(value As Integer)
            _ThrowDepth = value
        End Set
    End Property

    ''' <summary>
    ''' By the ShouldSerialize&lt;Property&gt; naming pattern, serializers that honour it skip
    ''' ThrowDepth when it is 0 or 100; e.g. 50 is written and 100 is not. The data contract above
    ''' still emits 100, because only 0 is its default.
    ''' </summary>
    Public Function ShouldSerializeThrowDepth() As Boolean
        Return ThrowDepth <> 0 AndAlso ThrowDepth <> 100
    End Function

    Private _ThrowCount As Integer
    ''' <summary>
    ''' Throw Count (Scheduling) indicates stopSet duplicate limit
    ''' </summary>
    <DataMember(Name:="ThrowCount", EmitDefaultValue:=False, Order:=3)>
    Public Property ThrowCount As Integer
        Get
            Return _ThrowCount
        End Get
        Set(value As Integer)
            _ThrowCount = value
        End Set
    End Property

    Private _InPacket As Integer
    ''' <summary>
    ''' InPacket (Scheduling) Where > 0 indicates that the item should be scheduled in a fixed location within a packet.
    ''' e.g. 3 = 3rd item in packet 
    ''' </summary>
    <DataMember(Name:="InPacket", EmitDefaultValue:=False, Order:=5)>
    Public Property InPacket As Integer
        Get
            Return _InPacket
        End Get
        Set(value As Integer)
            _InPacket = value
        End Set
    End Property

#End Region

#Region "Constructors"

    ''' <summary>
    ''' Leaves every integer property at 0, which suits deserialisation followed by SetXml.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' New Constructor for NEW attribute
    ''' </summary>
    ''' <param name="newStationId"></param>
    ''' <param name="newType"></param>
    ''' <param name="newIndex"></param>
    ''' <param name="newNumber"></param>
    Public Sub New(newStationId As Integer, newType As AttributeTypeInfo.AttributesTypeEnum, newIndex As Integer, newNumber As Integer)
        ' Level, ThrowDepth, ThrowCount and InPacket stay 0, so none of them is serialised until
        ' set.
        StationId = newStationId
        AttributeType = newType
        AttributeIndex = newIndex
        AttributeNumber = newNumber
    End Sub

    ''' <summary>
    ''' New Constructor
    ''' </summary>
    ''' <param name="newStationId">StationId</param>
    ''' <param name="newType">AttributesTypeEnum Type</param>
    ''' <param name="newIndex">Integer Index</param>
    ''' <param name="newNumber">Integer Number</param>
    ''' <param name="newLevel">Integer Level</param>
    ''' <param name="throwDepth">Throw Depth (Scheduling)</param>
    ''' <param name="throwCount">Throw Count (Scheduling)</param>
    Public Sub New(ByVal newStationId As Integer, ByVal newType As AttributeTypeInfo.AttributesTypeEnum, ByVal newIndex As Integer, ByVal newNumber As Integer, ByVal newLevel As Integer, ByVal throwDepth As Integer, ByVal throwCount As Integer)
        StationId = newStationId
        AttributeType = newType
        AttributeIndex = newIndex
        AttributeNumber = newNumber
        AttributeLevel = newLevel
        ' Me. is required because the parameters throwDepth and throwCount shadow the properties
        ' of the same name. Without it each parameter would be assigned to itself and the property
        ' would stay 0. InPacket is not a parameter and stays 0.
        Me.ThrowDepth = throwDepth
        Me.ThrowCount = throwCount
    End Sub

#End Region 'Constructors

#Region "Methods and Functions"

    ''' <summary>
    ''' Persistent XElement of object 
    ''' </summary> 
    Public Function GetXml() As XElement
        ' The type is written with EnumName so that SetXml can parse it back with TryParse. The
        ' remaining integers become child elements through ToXElement.
        Dim itemAttributeX As New XElement("itemAttribute")
        itemAttributeX.Add(New XAttribute("stationId", StationId))
        itemAttributeX.Add(New XAttribute("type", AttributeType.EnumName))
        itemAttributeX.Add(New XAttribute("index", AttributeIndex.ToString))
        itemAttributeX.Add(AttributeNumber.ToXElement("number"))
        itemAttributeX.Add(AttributeLevel.ToXElement("level"))
        itemAttributeX.Add(ThrowDepth.ToXElement("throwDepth"))
        itemAttributeX.Add(ThrowCount.ToXElement("throwCount"))
        itemAttributeX.Add(InPacket.ToXElement("inPacket"))
        Return itemAttributeX
    End Function

    Public Function SetXml(attributeX As XElement) As Boolean
        ' Nothing gives False; any other element gives True even when single values fail to parse.
        ' A partial read therefore cannot be told from the return value.
        If attributeX Is Nothing Then
            Return False
        End If

        Try
            ' Val turns a missing or non-numeric attribute into 0 and reads a leading number, e.g.
            ' "12abc" gives 12. The Try keeps a value too large for Integer from stopping the rest
            ' of the read.
            StationId = CInt(Val(attributeX.@stationId))
        Catch ex As Exception
        End Try

        Try
            Dim parsedAttributeType As AttributeTypeInfo.AttributesTypeEnum
            ' An unrecognised type name leaves AttributeType as it was rather than resetting it.
            If AttributeTypeInfo.AttributesTypeEnum.TryParse(attributeX.@type, parsedAttributeType) Then
                AttributeType = parsedAttributeType
            End If

        Catch ex As Exception
        End Try

        Try
            AttributeIndex = CInt(Val(attributeX.@index))
        Catch ex As Exception
        End Try

        ' Child elements are read with 0 passed as the default argument, under the same names
        ' GetXml writes.
        AttributeNumber = attributeX.ReadSettingFromXml("number", 0)
        AttributeLevel = attributeX.ReadSettingFromXml("level", 0)
        ThrowDepth = attributeX.ReadSettingFromXml("throwDepth", 0)
        ThrowCount = attributeX.ReadSettingFromXml("throwCount", 0)
        InPacket = attributeX.ReadSettingFromXml("inPacket", 0)

        Return True
    End Function

    ''' <summary>
    ''' ToString Override
    ''' </summary>
    ''' <returns>Friendly String Description</returns>
    Public Overrides Function ToString() As String
        ' The level is appended only when above 0. With level 0 the text ends at the number part,
        ' e.g. "number=5"; with level 3 it gains ", level=3".
        Return $"StationId={StationId}, type={AttributeType}, index={AttributeIndex}, number={AttributeNumber}" + If(AttributeLevel > 0, $", level={AttributeLevel}", "")
    End Function

    Public Overloads Function Equals(other As ItemAttribute) As Boolean Implements IEquatable(Of ItemAttribute).Equals
        Dim anotherIA = other
        If anotherIA Is Nothing Then Return False
        ' AttributeIndex and AttributeLevel are not compared, so two attributes that differ only
        ' in index or level are equal.
        Return (Me.StationId = anotherIA.StationId AndAlso
                 Me.AttributeType = anotherIA.AttributeType AndAlso
                 Me.AttributeNumber = anotherIA.AttributeNumber AndAlso
                 Me.ThrowDepth = anotherIA.ThrowDepth AndAlso
                 Me.ThrowCount = anotherIA.ThrowCount AndAlso
                 Me.InPacket = anotherIA.InPacket)
    End Function

    Public Overrides Function GetHashCode() As Integer
        ' Hashes a subset of the fields Equals compares (InPacket is left out), so attributes that
        ' are equal by Equals get equal hashes.
        Return Me.StationId.GetHashCode Xor Me.AttributeType.GetHashCode Xor Me.AttributeNumber.GetHashCode Xor Me.ThrowDepth.GetHashCode Xor Me.ThrowCount.GetHashCode
    End Function

#End Region 'Methods and Functions

End Class 'ItemAttribute
