' Holds one advert line's schedule as seven day assignments, ordered from the current culture's
' first day of the week. Initialise builds a fresh week, and CheckDaysAllExist repairs an existing
' one, reusing present days and creating any that are missing. Serialization writes only days with
' settings through DaySerializer, and reading rebuilds the full seven-day week. Xml and SetXml
' give an XML round trip that delegates each day to the day assignment. Days is replaced as a
' whole, never edited in place.
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports System.Collections.ObjectModel
Imports Newtonsoft.Json
Imports GaldeLio.Common6

Namespace Adverts
    <DataContract()> _
    Public Class AdvertLineWeekAssignment
        Implements INotifyPropertyChanged

        Public Event PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged
        Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub

        Public Sub New()

        End Sub

        Public Sub Initialise()
            Dim weekList As New List(Of AdvertLineDayAssignment)()
            Dim firstDayOfWeek As DayOfWeek = Globalization.CultureInfo.CurrentCulture.DateTimeFormat.FirstDayOfWeek
            For d = 0 To 6
                ' The sum wraps through Mod 7. With Monday (1) as first day, d = 6 gives 7 Mod 7 =
                ' 0, so Sunday comes last.
                Dim DayOfWeek As DayOfWeek = (firstDayOfWeek + d) Mod 7
                Dim dayAsg As AdvertLineDayAssignment = New AdvertLineDayAssignment() With {.DayOfWeek = DayOfWeek}
                dayAsg.Initialise()
                weekList.Add(dayAsg)
            Next
            _Days = New ReadOnlyCollection(Of AdvertLineDayAssignment)(weekList)

        End Sub

        ''' <summary>
        ''' Existing day objects are kept, and only their hours are checked. The collection is still
        ''' rebuilt in the current culture's order. If several entries share a weekday, only the
        ''' first survives.
        ''' </summary>
        Public Sub CheckDaysAllExist()
            If _Days Is Nothing OrElse _Days.Count = 0 Then
                Me.Initialise()
            Else
                Dim newList As New List(Of AdvertLineDayAssignment)()
                Dim firstDayOfWeek As DayOfWeek = Globalization.CultureInfo.CurrentCulture.DateTimeFormat.FirstDayOfWeek
                For d = 0 To 6
                    Dim DayOfWeek As DayOfWeek = (firstDayOfWeek + d) Mod 7
                    Dim dayAsg As AdvertLineDayAssignment = _Days.FirstOrDefault(Function(existingD) existingD.DayOfWeek = DayOfWeek)
                    If dayAsg Is Nothing Then
                        dayAsg = New AdvertLineDayAssignment() With {.DayOfWeek = DayOfWeek}
                        dayAsg.Initialise()
                    Else
                        dayAsg.CheckHoursAllExist()
                    End If
                    newList.Add(dayAsg)
                Next
                _Days = New ReadOnlyCollection(Of AdvertLineDayAssignment)(newList)
            End If
        End Sub


        ''' <summary>
        ''' This is set through its backing field _Days by Initialise, CheckDaysAllExist and the
        ''' DaySerializer setter.
        ''' </summary>
        Public ReadOnly Property Days As ReadOnlyCollection(Of AdvertLineDayAssignment)

        ''' <summary>
        ''' Only days reporting HasSettings are serialized, so a week with no settings writes an
        ''' empty list.
        ''' </summary>
        <DataMember(Name:="Days")>
        <JsonProperty(PropertyName:="Days")>
        Private Property DaySerializer As List(Of AdvertLineDayAssignment)
            Get
                If Me.Days Is Nothing Then
                    Return Nothing
                Else
                    Return Me.Days.Where(Function(i) i.HasSettings).ToList()
                End If
            End Get
            Set(value As List(Of AdvertLineDayAssignment))
                If value IsNot Nothing Then
                    Dim weekList As New List(Of AdvertLineDayAssignment)()
                    Dim firstDayOfWeek As DayOfWeek = Globalization.CultureInfo.CurrentCulture.DateTimeFormat.FirstDayOfWeek
                    For d = 0 To 6
                        Dim DayOfWeek As DayOfWeek = (firstDayOfWeek + d) Mod 7
                        Dim dayAsg As AdvertLineDayAssignment = value.Where(Function(i) CInt(i.DayOfWeek) = DayOfWeek).FirstOrDefault()
                        If dayAsg Is Nothing Then
                            dayAsg = New AdvertLineDayAssignment() With {.DayOfWeek = DayOfWeek}
                            dayAsg.Initialise()
                        End If
                        weekList.Add(dayAsg)
                    Next
                    _Days = New ReadOnlyCollection(Of AdvertLineDayAssignment)(weekList)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Any value outside 0 to 6 throws. A valid day that is absent from Days returns Nothing.
        ''' Days must already be populated.
        ''' </summary>
        <IgnoreDataMember()>
        Default Public ReadOnly Property Day(ByVal dayOfWeek As DayOfWeek) As AdvertLineDayAssignment
            Get
                Select Case CInt(dayOfWeek)
                    Case 0 To 6
                        Return _Days.Where(Function(d) d.DayOfWeek = dayOfWeek).FirstOrDefault()
                    Case Else
                        Throw New ArgumentOutOfRangeException("dayOfWeek")
                End Select
            End Get
        End Property

        ''' <summary>
        ''' This is true as soon as any one day has settings. It requires Days to be populated.
        ''' </summary>
        <IgnoreDataMember()>
        Public ReadOnly Property HasSettings As Boolean
            Get
                For Each d As AdvertLineDayAssignment In Me.Days
                    If d.HasSettings Then Return True
                Next
                Return False
            End Get
        End Property

        Public ReadOnly Property Xml As XElement
            Get
                ' The day elements are appended under this element, and the same element is
                ' returned.
                Dim el As New XElement(XName.Get("weekAssignment", ""))
                el.Add("")
                Dim current As XElement = el

                For Each d As AdvertLineDayAssignment In Me.Days
                    current.Add(d.Xml)
                Next
                Return current

            End Get
        End Property

        ''' <summary>
        ''' Each existing day takes the first dayAssignment element whose dayOfWeek setting matches
        ''' it. Elements for days not in Days are ignored, and days with no matching element keep
        ''' their current state.
        ''' </summary>
        Public Sub SetXml(el As XElement)
            If el IsNot Nothing Then
                Dim dayElements As IEnumerable(Of XElement) = el.Elements("dayAssignment").Select(Function(e) e)
                For Each d As AdvertLineDayAssignment In Me.Days
                    Dim dayElement As XElement = dayElements.Where(Function(x) XmlFn.ReadSettingFromXml(x, "dayOfWeek", d.DayOfWeek) = d.DayOfWeek).FirstOrDefault()
                    If dayElement IsNot Nothing Then d.SetXml(dayElement)
                Next
            End If
        End Sub

    End Class

End Namespace
