' Describes a stream source: a URL plus how many connection retries to make and how long to wait
' between them. Json.NET writes these under "Url", "Ret" and "RDL". The constructor starts with no
' URL, 10 retries and a zero delay. Each setter stores a changed value and raises PropertyChanged;
' the Url setter also does so whenever no URL is set yet.
Imports System.ComponentModel
Imports Newtonsoft.Json

Public Class MediaItemStreamLocation
    Implements INotifyPropertyChanged

    Public Sub New()
        MyBase.New()
        _Url = Nothing
        ' Kept equal to the DefaultValue(10) on MaxRetries, so a serializer set to ignore default
        ' values can omit 10 and still get 10 back from this constructor.
        _MaxRetries = 10
        _ConnectRetryDelay = TimeSpan.FromSeconds(0)
    End Sub

    <JsonProperty()>
    Public Property Url() As String
        Get
            Return _Url
        End Get
        Set(ByVal value As String)
            ' String.Equals is an ordinal, case-sensitive comparison, so a change only in letter
            ' case still counts as a new URL.
            If _Url Is Nothing OrElse Not _Url.Equals(value) Then
                _Url = value
                NotifyPropertyChanged("Url")
            End If
        End Set
    End Property
    Private _Url As String

    <JsonProperty("Ret"),
     DefaultValue(10)>
    Public Property MaxRetries() As Integer
        Get
            Return _MaxRetries
        End Get
        Set(ByVal value As Integer)
            If (Not _MaxRetries.Equals(value)) Then
                _MaxRetries = value
                NotifyPropertyChanged("MaxRetries")
            End If
        End Set
    End Property
    Private _MaxRetries As Integer

    <JsonProperty("RDL")>
    Public Property ConnectRetryDelay() As TimeSpan
        Get
            Return _ConnectRetryDelay
        End Get
        Set(ByVal value As TimeSpan)
            If (Not _ConnectRetryDelay.Equals(value)) Then
                _ConnectRetryDelay = value
                NotifyPropertyChanged("ConnectRetryDelay")
            End If
        End Set
    End Property
    Private _ConnectRetryDelay As TimeSpan

#Region "INotifyPropertyChanged Members"

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

#End Region

End Class
