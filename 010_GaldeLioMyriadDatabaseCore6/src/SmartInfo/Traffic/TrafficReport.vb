' Holds one traffic snapshot: the incidents, an optional grouping of them by type, and when the
' snapshot was refreshed. Each property is serialized as a data member. Each setter that stores a
' changed value raises PropertyChanged so bound views refresh. GroupedIncidents changes only when
' GroupIncidents is called, so set Incidents first and group afterwards.
Imports System.ComponentModel
Imports System.Runtime.Serialization
Namespace SmartInfo.Traffic
<DataContract()> Public Class TrafficReport
    Implements INotifyPropertyChanged
    ''' <summary>
    ''' Indicates that the data has changed.
    ''' This is the property to bind to if your user interface needs updating when the data changes.
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged
    Protected Friend Sub NotifyPropertyChanged(ByVal [propName] As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs([propName]))
    End Sub

    Private _Incidents As List(Of TrafficIncident)
    ''' <summary>
    ''' The getter creates an empty list on first read, so it never returns Nothing and callers can
    ''' Add to it directly.
    ''' </summary>
    <DataMember()> Public Property Incidents() As List(Of TrafficIncident)
        Get
            If _Incidents Is Nothing Then
                _Incidents = New List(Of TrafficIncident)
            End If
            Return _Incidents
        End Get
        Set(ByVal value As List(Of TrafficIncident))
            ' The comparison is by reference, so assigning the same list instance again does
            ' nothing, while a separate list with the same items is still re-sorted and announced.
            If _Incidents Is Nothing OrElse Not _Incidents.Equals(value) Then
                If value IsNot Nothing Then
                    ' Sorts by Type in enum order, then by Priority highest first within a type,
                    ' and stores a new list rather than the caller's.
                    value = value.OrderBy(Function(i) i.Type).ThenByDescending(Function(i) i.Priority).ToList
                End If
                _Incidents = value
                Me.NotifyPropertyChanged("Incidents")

            End If
        End Set
    End Property

    ''' <summary>
    ''' Each requested type gets a list, even an empty one; incidents of types not requested are
    ''' left out, and a type repeated in the argument makes Dictionary.Add throw.
    ''' </summary>
    Public Sub GroupIncidents(availableIncidentTypes As List(Of TrafficIncident.TypeEnum))
        If _Incidents Is Nothing Then
            Me.GroupedIncidents = Nothing
            Exit Sub
        End If

        Dim gI As New Dictionary(Of TrafficIncident.TypeEnum, List(Of TrafficIncident))
        For Each incidentType In availableIncidentTypes
            gI.Add(incidentType, _Incidents.Where(Function(i) i.Type = incidentType).OrderByDescending(Function(i) i.Priority).ToList)
        Next
        Me.GroupedIncidents = gI
    End Sub

    Private _GroupedIncidents As Dictionary(Of TrafficIncident.TypeEnum, List(Of TrafficIncident))
    <DataMember()> Public Property GroupedIncidents() As Dictionary(Of TrafficIncident.TypeEnum, List(Of TrafficIncident))
        Get
            Return _GroupedIncidents
        End Get
        Set(ByVal value As Dictionary(Of TrafficIncident.TypeEnum, List(Of TrafficIncident)))
            If _GroupedIncidents Is Nothing OrElse Not _GroupedIncidents.Equals(value) Then
                _GroupedIncidents = value
                Me.NotifyPropertyChanged("GroupedIncidents")
            End If
        End Set
    End Property

    Private _LastUpdatedUtc As Date
    <DataMember()> Public Property LastUpdatedUtc() As Date
        Get
            Return _LastUpdatedUtc
        End Get
        Set(value As Date)
            ' Date values compare by ticks, so setting the same moment twice raises no
            ' notification.
            If Not _LastUpdatedUtc.Equals(value) Then
                _LastUpdatedUtc = value
                Me.NotifyPropertyChanged("LastUpdatedUtc")
            End If
        End Set
    End Property
End Class
End Namespace
