' Holds one station's scheduling settings for a media item: an inhibit flag, a table of hourly
' restrictions keyed by day 1 (Monday) to 7 (Sunday), and optional follow-on restrictions. The
' constructor, SetToDefaults and deserialization all leave the table holding all seven days, which
' SetXml and IsHourRestricted index into. Settings persist two ways: through the data contract,
' where a private list property stands in for the dictionary, and through hand-built XML in GetXml
' and SetXml. CheckIsSetToDefaults lets both routes skip a day or the whole object when nothing
' differs from defaults. Dispose disposes each day entry and drops the table.
Imports System.ComponentModel
Imports Newtonsoft.Json
Imports System.Runtime.Serialization
Imports System.Xml.Linq

<DataContract>
Public Class MediaItemScheduling
    Implements INotifyPropertyChanged, IDisposable

#Region "Declarations"

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

#End Region

    ''' <summary>
    ''' Restrictions and its two aliases share the value 1, so Hours takes 2 and Packets 3; either
    ''' alias name parses to the same value as Restrictions.
    ''' </summary>
    Public Enum SchedulingItemTypeEnum
        Unknown
        Restrictions
        ' The day and hour restrictions are written and read back under these names.
        DayHourRestrictions = Restrictions
        DayHourSchedulingRestrictions = Restrictions
        Hours
        Packets
    End Enum

#Region "Properties"

    Private _StationId As Integer

    <DataMember(EmitDefaultValue:=False)>
    Public Property StationId() As Integer
        Get
            Return _StationId
        End Get
        Set(value As Integer)
            If Not _StationId.Equals(value) Then
                _StationId = value
                NotifyPropertyChanged("StationId")
            End If
        End Set
    End Property


    Private _SchedulingInhibited As Boolean

    <DataMember(EmitDefaultValue:=False)>
    Public Property SchedulingInhibited() As Boolean
        Get
            Return _SchedulingInhibited
        End Get
        Set(value As Boolean)
            If Not _SchedulingInhibited.Equals(value) Then
                _SchedulingInhibited = value
                NotifyPropertyChanged("SchedulingInhibited")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Not a data member itself; the data contract reads and writes it through
    ''' DayHourRestrictionsSerializer below.
    ''' </summary>
    Private _DayHourRestrictions As Dictionary(Of Integer, DayHourRestriction)

    Public Property DayHourRestrictions() As Dictionary(Of Integer, DayHourRestriction)
        Get
            Return _DayHourRestrictions
        End Get
        Set(value As Dictionary(Of Integer, DayHourRestriction))
            If _DayHourRestrictions Is Nothing OrElse Not _DayHourRestrictions.Equals(value) Then
                _DayHourRestrictions = value
                NotifyPropertyChanged("DayHourRestrictions")
            End If
        End Set
    End Property

    <DataMember(EmitDefaultValue:=False, Name:="DayHourRestrictions")>
    Private Property DayHourRestrictionsSerializer() As List(Of DayHourRestriction)
        Get
            ' Only days that differ from their defaults are written, and Nothing is returned when
            ' none do, so EmitDefaultValue drops the member entirely.
            If _DayHourRestrictions Is Nothing OrElse _DayHourRestrictions.Count = 0 Then Return Nothing
            Dim list As New List(Of DayHourRestriction)
            For Each item In _DayHourRestrictions
                If Not item.Value.CheckIsSetToDefaults() Then list.Add(item.Value)
            Next
            If list.Count = 0 Then Return Nothing
            Return list
        End Get
        Set(value As List(Of DayHourRestriction))
            ' Keys come from each entry's own DayOfWeek, so two entries with the same day make
            ' Dictionary.Add throw. The field is set directly, so no PropertyChanged is raised
            ' while reading.
            Dim dict As New Dictionary(Of Integer, DayHourRestriction)
            If value IsNot Nothing Then
                For Each item In value
                    dict.Add(item.DayOfWeek, item)
                Next
            End If
            _DayHourRestrictions = dict
        End Set
    End Property

    ''' <summary>
    ''' Determines if the specified DateTime (in UTC) is within any of the restricted hours
    ''' not to play certain media items.
    ''' </summary>
    ''' <param name="testDateTimeUtc">The Date Time (in UTC) to test for any hour restriction.</param>
    ''' <returns>True when in hour restrictions. False otherwise.</returns>
    Public Function IsHourRestricted(testDateTimeUtc As Date) As Boolean
        If _DayHourRestrictions Is Nothing Then Return False

        ' The UTC time is converted with the machine's local time zone before the day and hour are
        ' taken. Example: a local Sunday 23:30 gives index 7 and hour 23, and the result is entry
        ' 23 of that day's HourRestrictions.
        Dim localTime = testDateTimeUtc.ToLocalTime
        Dim index = CInt(localTime.DayOfWeek)
        ' Date.DayOfWeek numbers Sunday as 0; moving it to 7 matches the 1 to 7 keys, so Monday
        ' stays 1.
        If index = 0 Then index = 7
        If Not _DayHourRestrictions.ContainsKey(index) Then Return False

        Dim hourOfTheDay = localTime.Hour
        Dim hourRestriction As DayHourRestriction = Nothing
        ' The count check keeps the hour inside the list: hour 23 needs at least 24 entries, and a
        ' shorter list counts as not restricted.
        If _DayHourRestrictions.TryGetValue(index, hourRestriction) AndAlso hourRestriction.HourRestrictions.Count >= hourOfTheDay + 1 Then
            Return hourRestriction.HourRestrictions(hourOfTheDay)
        Else
            Return False
        End If
    End Function


    Private _Restrictions As MediaItemSchedulingRestrictions

    <DataMember(EmitDefaultValue:=False, Name:="Restrictions")>
    Public Property Restrictions() As MediaItemSchedulingRestrictions
        Get
            Return _Restrictions
        End Get
        Set(value As MediaItemSchedulingRestrictions)
            If _Restrictions Is Nothing OrElse Not _Restrictions.Equals(value) Then
                _Restrictions = value
                NotifyPropertyChanged("Restrictions")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Clearing the table here lets OnDeserialized tell whether the list member was present at all.
    ''' </summary>
    <OnDeserializing>
    Private Sub OnDeserializingMethod(context As StreamingContext)
        Me._DayHourRestrictions = Nothing
    End Sub

    ''' <summary>
    ''' Only non-default days were written, so every missing day from 1 to 7 is added back as a
    ''' default entry, restoring the full seven-day table.
    ''' </summary>
    <OnDeserialized>
    Friend Sub OnDeserializedMethod(context As StreamingContext)
        ' Check if day hour restrictions loaded properly.
        If _DayHourRestrictions Is Nothing Then _DayHourRestrictions = New Dictionary(Of Integer, DayHourRestriction)()

        ' Check for missing values in the collection
        For i = 1 To 7
            If Not _DayHourRestrictions.ContainsKey(i) Then
                Dim v As New DayHourRestriction With {.DayOfWeek = i}
                _DayHourRestrictions.Add(i, v)
            End If
        Next
    End Sub

#End Region

#Region "Serialization/Deserialization"

    Public Function GetXml() As XElement
        ' An object left at defaults produces no element, so callers must accept Nothing.
        If CheckIsSetToDefaults() Then Return Nothing

        ' A day at defaults yields Nothing inside the XML literal, which adds no child, so only
        ' changed days appear, each as its index plus one packed value.
        Return <mediaItemScheduling stationId=<%= ModGeneral.ToInvariantString(Me.StationId) %>>
                   <%= XmlFn.ToXElement(Me.SchedulingInhibited, "schedulingInhibited") %>
                   <dayHourRestrictions>
                       <%= From itemX In Me.DayHourRestrictions Select If(itemX.Value.CheckIsSetToDefaults(), Nothing,
                           <dayHourRestriction index=<%= itemX.Key %>><%= itemX.Value.GetDayHourRestrictionValue() %></dayHourRestriction>) %>
                   </dayHourRestrictions>
               </mediaItemScheduling>
    End Function

    ''' <summary>
    ''' Returns False without touching any state for a null element or one whose name, ignoring
    ''' case, is not mediaItemScheduling.
    ''' </summary>
    Public Function SetXml(itemX As XElement) As Boolean
        If itemX Is Nothing Then Return False

        Select Case itemX.Name.LocalName.ToLower()
            Case "mediaitemscheduling"
                Me.StationId = Val(itemX.@stationId)

                Me.SchedulingInhibited = XmlFn.ReadSettingFromXml(Of Boolean)(itemX, "schedulingInhibited", False)

                Dim dayHourRestrictionsX = itemX.Elements("dayHourRestrictions").FirstOrDefault()
                If dayHourRestrictionsX IsNot Nothing Then
                    For Each valueX In dayHourRestrictionsX.Elements
                        Dim dayOfWeek = Val(valueX.@index)
                        ' Indexes outside 1 to 7 are skipped. Valid ones index the table directly,
                        ' relying on all seven keys being present. Days absent from the XML keep
                        ' their current values rather than being reset.
                        If ModGeneral.IsInRange(dayOfWeek, 1, 7) Then
                            Me.DayHourRestrictions(CInt(dayOfWeek)).SetDayHourRestrictionValue(Val(valueX.Value))
                        End If
                    Next
                End If
                Return True
            Case Else
                Return False
        End Select
    End Function

#End Region

    Public Sub New()

        ' Only the day table is reset here; StationId, SchedulingInhibited and Restrictions are
        ' left as they are.
        SetToDefaults()

    End Sub

    Public Sub SetToDefaults()

        Dim dict As New Dictionary(Of Integer, DayHourRestriction)
        For i = 1 To 7
            Dim v As New DayHourRestriction With {.DayOfWeek = i}
            dict.Add(i, v)
        Next
        ' A new dictionary differs by reference, so assigning it through the property always
        ' raises PropertyChanged.
        Me.DayHourRestrictions = dict

    End Sub

    Public Sub New(stationId As Integer)

        Me.New()
        Me.StationId = stationId

    End Sub

    ''' <summary>
    ''' True only when scheduling is not inhibited, every day entry is at defaults and Restrictions
    ''' is absent or empty; StationId is not considered. It reads the day table, so it cannot be
    ''' used after Dispose has set the table to Nothing.
    ''' </summary>
    Public Function CheckIsSetToDefaults() As Boolean

        If Me.SchedulingInhibited() Then Return False

        For Each item In Me.DayHourRestrictions.Values
            If Not item.CheckIsSetToDefaults() Then Return False
        Next

        If Restrictions IsNot Nothing AndAlso Restrictions.HasSettings() Then Return False

        Return True

    End Function

#Region "IDisposable Support"
    Private disposedValue As Boolean

    ''' <summary>
    ''' Each day entry is disposed before the table is cleared and dropped. disposedValue is set
    ''' even when disposing is False, so any later call does nothing.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not disposedValue Then
            If disposing Then
                If _DayHourRestrictions IsNot Nothing Then
                    For Each drh In _DayHourRestrictions.Values
                        drh.Dispose()
                    Next
                    _DayHourRestrictions?.Clear()
                    _DayHourRestrictions = Nothing
                End If
            End If
        End If
        disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
    End Sub
#End Region

End Class
