' Stores a media item's optional custom gain in dB and its levels summary, written by data
' contract under the short names "CG" and "LS" and left out when they are null. Each setter stores
' the value and raises PropertyChanged when the field is still empty or holds a different value.
' The constructor assigns through these setters, so the same check and event apply there.
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports GaldeLio.Multimedia6
Imports GaldeLio.MyriadCore6

<DataContract>
Public Class MediaItemLevels
    Implements INotifyPropertyChanged

    Public Sub New() : End Sub

    Public Sub New(customGainDb As Double?, levelsSummary As LevelsSummary)
        Me.CustomGaindB = customGainDb
        Me.LevelsSummary = levelsSummary
    End Sub

#Region "Properties"

    Private _CustomGaindB As Double?

    <DataMember(Name:="CG", EmitDefaultValue:=False)>
    Public Property CustomGaindB() As Double?
        Get
            Return _CustomGaindB
        End Get
        Set(value As Double?)
            ' When the field is still Nothing the check short-circuits, so even assigning Nothing
            ' again stores it and raises the event; otherwise Nullable.Equals compares the held
            ' values, so 3.0 replacing 3.0 stays silent.
            If _CustomGaindB Is Nothing OrElse Not _CustomGaindB.Equals(value) Then
                _CustomGaindB = value
                NotifyPropertyChanged("CustomGaindB")
            End If
        End Set
    End Property

    Private _LevelsSummary As LevelsSummary

    <DataMember(Name:="LS", EmitDefaultValue:=False)>
    Public Property LevelsSummary() As LevelsSummary
        Get
            Return _LevelsSummary
        End Get
        Set(value As LevelsSummary)
            If _LevelsSummary Is Nothing OrElse Not _LevelsSummary.Equals(value) Then
                _LevelsSummary = value
                NotifyPropertyChanged("LevelsSummary")
            End If
        End Set
    End Property

#End Region

#Region "INotifyPropertyChanged Members"

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

#End Region

End Class
