' Defines the media read and search contract. It offers asynchronous reads of one item, one item
' in full, a contiguous id range or an id list, plus a parameterised search. Results are wrapped
' in ObjectResult or in the ResultBase-derived SearchMediaResults, except for the range read,
' which returns MediaItems directly.
Imports System.Runtime.Serialization
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6

Namespace Media
    Public Interface IMedia
        ''' <summary>
        ''' useReadCache is True when omitted, so a caller has to pass False explicitly to change
        ''' that.
        ''' </summary>
        Function ReadItemAsync(mediaId As Integer, stationId As Integer, attributesStationId As Integer, additionalInfo As MediaItemAdditionalInfoEnum, extraInfo As MediaItemExtraInfoEnum, Optional useReadCache As Boolean = True) As Task(Of ObjectResult(Of MediaItem))
        Function ReadItemAsync(mediaId As Integer) As Task(Of ObjectResult(Of MediaItem))
        Function ReadEntireItemAsync(mediaId As Integer) As Task(Of ObjectResult(Of MediaItem))
        Function ReadItemsRangeAsync(firstMediaId As Integer, lastMediaId As Integer, attributesStationId As Integer, populateMissingSequences As Boolean, additionalInfo As MediaItemAdditionalInfoEnum, silentMode As Boolean) As Task(Of MediaItems)
        Function ReadItemsAsync(mediaIds As List(Of Integer), stationId As Integer, populateMissingItems As Boolean, additionalInfo As MediaItemAdditionalInfoEnum) As Task(Of ObjectResult(Of MediaItems))
        '''<summary>Return the set of media items which match the given parameters</summary>
        Function SearchMediaAsync(params As SearchMediaParams) As Task(Of SearchMediaResults)
        ''' <summary>
        ''' Only the members marked DataMember take part in data-contract serialisation.
        ''' </summary>
        <DataContract>
        Class SearchMediaResults
            Inherits ResultBase
            <DataMember> Public Property Items As MediaItems
            ''' <summary>
            ''' This stays 0 unless the implementation sets it.
            ''' </summary>
            <DataMember> Public Property NumberOfResultsLimitedTo As Integer = 0
            ''' <summary>
            ''' Leaves Items as Nothing, so consumers should null-check it.
            ''' </summary>
            Public Sub New()
            End Sub
            ''' <summary>
            ''' The failure constructors pass the message and exception to ResultBase and leave
            ''' Items unset.
            ''' </summary>
            Public Sub New(failMsg As String, ex As Exception)
                MyBase.New(failMsg, ex)
            End Sub
            Public Sub New(ex As Exception)
                MyBase.New(ex)
            End Sub
        End Class
    End Interface
End Namespace
