' Holds the editable settings of a voice-track placeholder and raises PropertyChanged whenever a
' setter changes a value, so bound views can update. SetIntoLogItem copies the title into a
' LogItem and serializes the whole object as JSON into InformationString(1). ReadFromLogItem and
' ReadFromString turn that text back into an instance, and they return Nothing for missing, blank
' or unparsable text.
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations

''' <summary>
''' Contains information that is used for creation and editing of placeholder items
''' </summary>
Public Class VoiceTrackPlaceholderParams
    Implements INotifyPropertyChanged

    Private _ItemTitle As String
    Private _MediaId As Integer
    Private _MediaIdMode As VtPlaceholderMediaIdModeEnum
    Private _DurationMode As VtPlaceholderDurationModeEnum
    ''' <summary>
    ''' This 10-second start value matches the DefaultValue attribute on Duration, which Json.NET
    ''' compares against when writing and reading.
    ''' </summary>
    Private _Duration As TimeSpan = TimeSpan.FromSeconds(10)
    Private _MultiStationMode As VtPlaceholderMultiStationModeEnum

    Public Property ItemTitle As String
        Get
            Return _ItemTitle
        End Get
        Set(value As String)
            ' When _ItemTitle is Nothing the value is always assigned and the event raised, even
            ' if the new value is also Nothing.
            If _ItemTitle Is Nothing OrElse Not _ItemTitle.Equals(value) Then
                _ItemTitle = value
                NotifyPropertyChanged("ItemTitle")
            End If
        End Set
    End Property

    Public Property MediaId As Integer
        Get
            Return _MediaId
        End Get
        Set(value As Integer)
            If Not _MediaId.Equals(value) Then
                _MediaId = value
                NotifyPropertyChanged("MediaId")
            End If
        End Set
    End Property

    Public Property MediaIdMode As VtPlaceholderMediaIdModeEnum
        Get
            Return _MediaIdMode
        End Get
        Set(value As VtPlaceholderMediaIdModeEnum)
            If Not _MediaIdMode.Equals(value) Then
                _MediaIdMode = value
                NotifyPropertyChanged("MediaIdMode")
            End If
        End Set
    End Property

    Public Property DurationMode As VtPlaceholderDurationModeEnum
        Set(value As VtPlaceholderDurationModeEnum)
            If Not Me.DurationMode.Equals(value) Then
                _DurationMode = value
                NotifyPropertyChanged("DurationMode")
                ' HasDuration is computed from DurationMode, so its change is announced here
                ' because it has no setter of its own.
                NotifyPropertyChanged("HasDuration")
            End If
        End Set
        Get
            Return _DurationMode
        End Get
    End Property

    Public ReadOnly Property HasDuration As Boolean
        Get
            ' HasDuration is True only for SpecificDuration and RecommendedDuration, and False for
            ' every other mode.
            Return (Me.DurationMode = VtPlaceholderDurationModeEnum.SpecificDuration OrElse Me.DurationMode = VtPlaceholderDurationModeEnum.RecommendedDuration)
        End Get
    End Property

    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub


    ''' <summary>
    ''' Because of IgnoreAndPopulate, Json.NET leaves Duration out of the JSON when it equals 10
    ''' seconds. When reading JSON that has no Duration, it fills in 10 seconds.
    ''' </summary>
    <DefaultValue(GetType(TimeSpan), "00:00:10")>
    <Newtonsoft.Json.JsonProperty(DefaultValueHandling:=Newtonsoft.Json.DefaultValueHandling.IgnoreAndPopulate)>
    Public Property Duration As TimeSpan
        Get
            Return _Duration
        End Get
        Set(value As TimeSpan)
            If Not _Duration.Equals(value) Then
                _Duration = value
                NotifyPropertyChanged("Duration")
            End If
        End Set
    End Property

    Public Property MultiStationMode As VtPlaceholderMultiStationModeEnum
        Get
            Return _MultiStationMode
        End Get
        Set(value As VtPlaceholderMultiStationModeEnum)
            If Not _MultiStationMode.Equals(value) Then
                _MultiStationMode = value
                NotifyPropertyChanged("MultiStationMode")
            End If
        End Set
    End Property

    Public Sub SetFromLogItem(item As LogItem)
        ' Since the actual info is all in the json, there is not much to do here.
    End Sub

    Public Sub SetIntoLogItem(item As LogItem)
        If item IsNot Nothing Then
            item.ItemTitle = Me.ItemTitle
            ' Json.NET writes every public property, including the read-only HasDuration. On
            ' reading, HasDuration is skipped because it has no setter.
            item.InformationString(1) = Newtonsoft.Json.JsonConvert.SerializeObject(Me)
        End If
    End Sub

    Public Shared Function ReadFromLogItem(item As LogItem) As VoiceTrackPlaceholderParams
        If item Is Nothing Then Return Nothing Else Return ReadFromString(item.InformationString(1))

    End Function

    Public Shared Function ReadFromString(paramsString As String) As VoiceTrackPlaceholderParams
        If String.IsNullOrWhiteSpace(paramsString) Then Return Nothing

        Try
            ' Deserialization goes through the property setters, so PropertyChanged fires on a new
            ' object that has no handlers yet.
            Return Newtonsoft.Json.JsonConvert.DeserializeObject(Of VoiceTrackPlaceholderParams)(paramsString)
        Catch ex As Exception
            ' Malformed JSON gives Nothing instead of an exception, so callers must check for
            ' Nothing.
            Return Nothing
        End Try
    End Function


End Class
