' Holds per-range settings for serialization by both DataContract and Json.NET: normalisation
' parameters, background and text colours, and a recycle override with its hour count. Each setter
' assigns and raises PropertyChanged only when the value differs, so bound views refresh once per
' real change. Members at their type default are left out by DataContract serialization, and null
' colours are also skipped by Json.NET.
Imports GaldeLio.MyriadCore6
Imports Newtonsoft.Json
Imports System.Runtime.Serialization
Imports System.ComponentModel

<DataContract>
Public Class MediaRangeSettings
    Implements INotifyPropertyChanged
    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub
    ''' <summary>
    ''' Track level normalisation settings
    ''' </summary>
    <DataMember(EmitDefaultValue:=False)>
    Public Property Normalisation As NormalisationParams
        Get
            ' Recreates the parameters if they were set to Nothing, so readers never receive
            ' Nothing even though the setter accepts it.
            If _Normalisation Is Nothing Then _Normalisation = New NormalisationParams
            Return _Normalisation
        End Get
        Set(value As NormalisationParams)
            ' A Nothing field counts as changed; otherwise NormalisationParams.Equals decides.
            If _Normalisation Is Nothing OrElse Not _Normalisation.Equals(value) Then
                _Normalisation = value
                NotifyPropertyChanged("Normalisation")
            End If
        End Set
    End Property
    Private _Normalisation As New NormalisationParams


    <DataMember(EmitDefaultValue:=False)>
    <JsonProperty(NullValueHandling:=NullValueHandling.Ignore)>
    Public Property BackColor As System.Nullable(Of System.Windows.Media.Color)
        Get
            Return _BackColor
        End Get
        Set(value As System.Nullable(Of System.Windows.Media.Color))

            ' Nullable Equals compares both presence and colour. An empty current value always
            ' counts as changed, so assigning Nothing to Nothing still notifies.
            If Not _BackColor.HasValue OrElse Not _BackColor.Equals(value) Then
                _BackColor = value
                NotifyPropertyChanged("BackColor")
            End If
        End Set
    End Property
    Private _BackColor As System.Nullable(Of System.Windows.Media.Color)

    <DataMember(EmitDefaultValue:=False)>
    <JsonProperty(NullValueHandling:=NullValueHandling.Ignore)>
    Public Property TextColor As System.Nullable(Of System.Windows.Media.Color)
        Get
            Return _TextColor
        End Get
        Set(value As System.Nullable(Of System.Windows.Media.Color))

            ' Same rule as BackColor: while no colour is set, every assignment notifies.
            If Not _TextColor.HasValue OrElse Not _TextColor.Equals(value) Then
                _TextColor = value
                NotifyPropertyChanged("TextColor")
            End If
        End Set
    End Property
    Private _TextColor As System.Nullable(Of System.Windows.Media.Color)

    <DataMember(EmitDefaultValue:=False)>
    <JsonProperty(NullValueHandling:=NullValueHandling.Ignore)>
    Public Property UseRecycleOverride As Boolean
        Get
            Return _UseRecycleOverride
        End Get
        Set(value As Boolean)
            ' False is the type default, so it is left out when serialized.
            If Not _UseRecycleOverride.Equals(value) Then
                _UseRecycleOverride = value
                NotifyPropertyChanged("UseRecycleOverride")
            End If
        End Set
    End Property
    Private _UseRecycleOverride As Boolean

    <DataMember(EmitDefaultValue:=False)>
    <System.ComponentModel.DefaultValue(1)>
    <JsonProperty(NullValueHandling:=NullValueHandling.Ignore)>
    Public Property RecycleHours As Integer
        Get
            Return _RecycleHours
        End Get
        Set(value As Integer)
            If Not _RecycleHours.Equals(value) Then
                _RecycleHours = value
                NotifyPropertyChanged("RecycleHours")
            End If
        End Set
    End Property
    ''' <summary>
    ''' The field starts at 24; the DefaultValue attribute above does not initialise it.
    ''' </summary>
    Private _RecycleHours As Integer = 24
End Class
