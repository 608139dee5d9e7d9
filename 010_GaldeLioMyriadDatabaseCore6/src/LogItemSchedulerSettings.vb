Imports System.ComponentModel
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports Newtonsoft.Json

''' <summary>
''' What the scheduler is to put into a log slot: the attributes an item must have (ItemAttributes)
''' or must not have (PreventedAttributes), the release years and ending it must fit, and, for a
''' listener request slot, how old a request may be. Kept with the log item as JSON.
''' </summary>
Public Class LogItemSchedulerSettings

    <JsonProperty(NullValueHandling:=NullValueHandling.Ignore)>
    Public Property ItemAttributes As New List(Of ItemAttribute)

    <JsonProperty(NullValueHandling:=NullValueHandling.Ignore)>
    Public Property PreventedAttributes As New List(Of ItemAttribute)

    <JsonProperty(NullValueHandling:=NullValueHandling.Ignore)>
    Public Property StartYear As Integer?

    <JsonProperty(NullValueHandling:=NullValueHandling.Ignore)>
    Public Property EndYear As Integer?

    <DefaultValue(GetType(MediaEndingEnum), "0")>
    Public Property EndingType As MediaEndingEnum

    ''' <summary>
    ''' Zero or less: the station's default listener request age is used.
    ''' </summary>
    Public Property RequestMaxAge As TimeSpan

    <DefaultValue(False)>
    Public Property IsSimulcastItem As Boolean

    <DefaultValue(0)>
    Public Property BRRequestId As Integer

    <DefaultValue(False)>
    Public Property IsLocked As Boolean

    <DefaultValue(True)>
    Public Property IsDroppable As Boolean = True

    <DefaultValue(True)>
    Public Property IsTrimmable As Boolean = True

    <DefaultValue(False)>
    Public Property IsRequestItem As Boolean

    <JsonProperty(NullValueHandling:=NullValueHandling.Ignore)>
    Public Property EndTriggers As List(Of LogItem.EndTrigger)

    <JsonProperty(NullValueHandling:=NullValueHandling.Ignore)>
    Public Property ItemSettings As String

    Public Function ShouldSerializeItemAttributes() As Boolean
        Return ItemAttributes IsNot Nothing AndAlso ItemAttributes.Count > 0
    End Function

    Public Function ShouldSerializePreventedAttributes() As Boolean
        Return PreventedAttributes IsNot Nothing AndAlso PreventedAttributes.Count > 0
    End Function

    ''' <summary>
    ''' True when anything is set that the scheduler uses.
    ''' </summary>
    Public ReadOnly Property HasSettings As Boolean
        Get
            Return ShouldSerializeItemAttributes() OrElse ShouldSerializePreventedAttributes() OrElse StartYear.HasValue OrElse EndYear.HasValue OrElse
                EndingType <> 0 OrElse RequestMaxAge > TimeSpan.Zero OrElse IsSimulcastItem OrElse BRRequestId <> 0
        End Get
    End Property

    ''' <summary>
    ''' The scheduled attributes of a type, in index order.
    ''' </summary>
    Public Function GetScheduledAttributes(attributeType As AttributeTypeInfo.AttributesTypeEnum) As List(Of ItemAttribute)
        If ItemAttributes Is Nothing Then Return New List(Of ItemAttribute)
        Return ItemAttributes.Where(Function(a) a.AttributeType = attributeType).OrderBy(Function(a) a.AttributeIndex).ToList
    End Function

    Public Function GetPreventedAttributes(attributeType As AttributeTypeInfo.AttributesTypeEnum) As List(Of ItemAttribute)
        If PreventedAttributes Is Nothing Then Return New List(Of ItemAttribute)
        Return PreventedAttributes.Where(Function(a) a.AttributeType = attributeType).OrderBy(Function(a) a.AttributeIndex).ToList
    End Function

    ''' <summary>
    ''' The number of the first scheduled attribute of a type, or 0 when there is none.
    ''' </summary>
    Public Function GetFirstScheduledAttribute(attributeType As AttributeTypeInfo.AttributesTypeEnum) As Integer
        Return If(GetScheduledAttributes(attributeType).FirstOrDefault?.AttributeNumber, 0)
    End Function

    Public Function HasScheduledAttribute(attributeType As AttributeTypeInfo.AttributesTypeEnum, attributeNumber As Integer) As Boolean
        Return ItemAttributes IsNot Nothing AndAlso ItemAttributes.Any(Function(a) a.AttributeType = attributeType AndAlso a.AttributeNumber = attributeNumber)
    End Function

    ''' <summary>
    ''' Adds copies of the given attributes that are not scheduled yet.
    ''' </summary>
    Public Sub AddItemAttributes(attributes As IEnumerable(Of ItemAttribute))
        If attributes Is Nothing Then Return
        If ItemAttributes Is Nothing Then ItemAttributes = New List(Of ItemAttribute)
        For Each attribute In attributes
            If Not ItemAttributes.Any(Function(a) a.StationId = attribute.StationId AndAlso a.AttributeType = attribute.AttributeType AndAlso a.AttributeNumber = attribute.AttributeNumber) Then
                ItemAttributes.Add(New ItemAttribute(attribute.StationId, attribute.AttributeType, attribute.AttributeIndex, attribute.AttributeNumber))
            End If
        Next
    End Sub

    Public Sub RemoveScheduledAttribute(stationId As Integer, attributeType As AttributeTypeInfo.AttributesTypeEnum, attributeNumber As Integer)
        ItemAttributes?.RemoveAll(Function(a) (a.StationId = stationId OrElse a.StationId = 0) AndAlso a.AttributeType = attributeType AndAlso a.AttributeNumber = attributeNumber)
    End Sub

    Public Sub RemoveAllScheduledAttributesByType(stationId As Integer, attributeType As AttributeTypeInfo.AttributesTypeEnum)
        ItemAttributes?.RemoveAll(Function(a) (a.StationId = stationId OrElse a.StationId = 0) AndAlso a.AttributeType = attributeType)
    End Sub
End Class
