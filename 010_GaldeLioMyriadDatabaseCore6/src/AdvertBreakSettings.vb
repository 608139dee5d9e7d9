' Holds the optional limits for an advert break in a log: an estimated duration, a maximum
' duration and a maximum number of adverts. Change notification comes from LogItemSettingsBase.
' Each setter raises PropertyChanged through the inherited NotifyPropertyChanged. Each value is
' written by Newtonsoft.Json under a short key.
Imports Newtonsoft.Json
Public Class AdvertBreakSettings
    Inherits LogItemSettingsBase

    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Nothing means no estimate. With IgnoreAndPopulate the key is left out of the JSON while the
    ''' value is empty.
    ''' </summary>
    Private _EstimatedDuration As Nullable(Of TimeSpan)
    <JsonProperty(PropertyName:="estDur", DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
    Public Property EstimatedDuration As Nullable(Of TimeSpan)
        Get
            Return _EstimatedDuration
        End Get
        Set(value As Nullable(Of TimeSpan))
            ' While the field is empty, every assignment stores the value and notifies, even an
            ' assignment of Nothing. Once a value is held, Nullable.Equals suppresses the event
            ' for an equal value, so setting 00:02:30 twice raises it once.
            If _EstimatedDuration.HasValue = False OrElse _EstimatedDuration.Equals(value) = False Then
                _EstimatedDuration = value
                NotifyPropertyChanged("EstimatedDuration")
            End If
        End Set
    End Property

    Private _MaxBreakDuration As Nullable(Of TimeSpan)
    <JsonProperty(PropertyName:="maxDur", DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
    Public Property MaxBreakDuration As Nullable(Of TimeSpan)
        Get
            Return _MaxBreakDuration
        End Get
        Set(value As Nullable(Of TimeSpan))
            If _MaxBreakDuration.HasValue = False OrElse _MaxBreakDuration.Equals(value) = False Then
                _MaxBreakDuration = value
                NotifyPropertyChanged("MaxBreakDuration")
            End If
        End Set
    End Property

    Private _MaxAdvertsInBreak As Nullable(Of Integer)
    <JsonProperty(PropertyName:="maxAds", DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
    Public Property MaxAdvertsInBreak As Nullable(Of Integer)
        Get
            Return _MaxAdvertsInBreak
        End Get
        Set(value As Nullable(Of Integer))
            If _MaxAdvertsInBreak.HasValue = False OrElse _MaxAdvertsInBreak.Equals(value) = False Then
                _MaxAdvertsInBreak = value
                NotifyPropertyChanged("MaxAdvertsInBreak")
            End If
        End Set
    End Property
End Class
