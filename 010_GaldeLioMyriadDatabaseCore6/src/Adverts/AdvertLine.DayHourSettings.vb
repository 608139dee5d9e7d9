' Keeps an advert line's play requirements per day and per hour, with change notification for data
' binding, and saves them through data contracts, Json.NET and XML. A day holds a read-only list
' of 24 hour slots; Initialise, CheckHoursAllExist and the HoursSerializer setter each rebuild it
' so that a slot's position equals its Hour. Each day also has six optional range play counts, and
' HasSettings looks at those and at the hour codes. The settings class creates its week assignment
' lazily on first read, except while the deserialization callbacks have marked it as loading.
Namespace Adverts

    ''' <summary>
    ''' One day of the week with 24 hour slots and six range counts. Hours stays Nothing on a new
    ''' instance until Initialise, CheckHoursAllExist, HoursSerializer or deserialization builds it,
    ''' and Item, HasSettings and ToString all need it built.
    ''' </summary>
    <System.Runtime.Serialization.DataContract>
    Public Class AdvertLineDayAssignment
        Implements System.ComponentModel.INotifyPropertyChanged

#Region "INotifyPropertyChanged"
        Public Event PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        Protected Friend Sub NotifyPropertyChanged(propName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
        End Sub
#End Region

        ''' <summary>
        ''' Replaces any existing slots with 24 blank ones for hours 0 to 23, so all hour settings
        ''' are lost.
        ''' </summary>
        Public Sub Initialise()
            Dim hs As New List(Of AdvertLineHourAssignment)
            For i As Integer = 0 To 23
                hs.Add(New AdvertLineHourAssignment With {.Hour = i})
            Next
            _Hours = New System.Collections.ObjectModel.ReadOnlyCollection(Of AdvertLineHourAssignment)(hs)
        End Sub
        ''' <summary>
        ''' Repairs a list without losing settings: for each hour 0 to 23 it keeps the first slot
        ''' with that Hour and adds a blank slot where none exists. Duplicates and hours outside 0
        ''' to 23 are dropped. For example, slots for hours 3, 3 and 30 become 24 slots, where slot
        ''' 3 is the first of the two and the rest are new.
        ''' </summary>
        Public Sub CheckHoursAllExist()
            If _Hours Is Nothing OrElse _Hours.Count = 0 Then
                Me.Initialise()
            Else
                Dim hs As New List(Of AdvertLineHourAssignment)
                For i As Integer = 0 To 23
                    Dim h As AdvertLineHourAssignment = (From hh In _Hours Where hh.Hour = i).FirstOrDefault
                    If h Is Nothing Then
                        h = New AdvertLineHourAssignment With {.Hour = i}
                    End If
                    hs.Add(h)
                Next
                _Hours = New System.Collections.ObjectModel.ReadOnlyCollection(Of AdvertLineHourAssignment)(hs)
            End If
        End Sub

        Private _DayOfWeek As DayOfWeek
        <System.Runtime.Serialization.DataMember>
        Public Property DayOfWeek As DayOfWeek
            Get
                Return Me._DayOfWeek
            End Get
            Set(value As DayOfWeek)
                ' Both names are raised because DayOfWeekCaption is derived from this value.
                If Not Me._DayOfWeek.Equals(value) Then
                    Me._DayOfWeek = value
                    NotifyPropertyChanged("DayOfWeek")
                    NotifyPropertyChanged("DayOfWeekCaption")
                End If
            End Set
        End Property

        ''' <summary>
        ''' After any rebuild, position n holds the slot for hour n. Item and ToString index by
        ''' position and rely on this.
        ''' </summary>
        Private _Hours As System.Collections.ObjectModel.ReadOnlyCollection(Of AdvertLineHourAssignment)
        Public ReadOnly Property Hours As System.Collections.ObjectModel.ReadOnlyCollection(Of AdvertLineHourAssignment)
            Get
                Return Me._Hours
            End Get
        End Property
        ''' <summary>
        ''' The private serialized view of Hours, written as "Hours" for both serializers, so that
        ''' the public Hours can stay read-only.
        ''' </summary>
        <Newtonsoft.Json.JsonProperty("Hours")>
        <System.Runtime.Serialization.DataMember(Name:="Hours")>
        Private Property HoursSerializer As List(Of AdvertLineHourAssignment)
            Get
                If Me.Hours Is Nothing Then
                    Return Nothing
                Else
                    '2022oct03 - now only serializing those with a setting:
                    Dim activeHours As List(Of AdvertLineHourAssignment) = (From h In Me.Hours Where h.HasSettings Select h).ToList
                    If activeHours.Any Then
                        Return activeHours
                    Else
                        Return Nothing
                    End If
                End If
            End Get
            Set(value As List(Of AdvertLineHourAssignment))
                ' Since the getter writes only active hours, the list read back is padded to 24
                ' with blank slots. For example, a single entry for hour 9 becomes 24 slots, with
                ' slot 9 taken from the input. A Nothing value leaves _Hours as it was.
                If value IsNot Nothing Then
                    Dim hs As New List(Of AdvertLineHourAssignment)
                    For index As Integer = 0 To 23
                        Dim h As AdvertLineHourAssignment = (From hh In value Where hh.Hour = index).FirstOrDefault
                        If h Is Nothing Then
                            h = New AdvertLineHourAssignment With {.Hour = index}
                        End If
                        hs.Add(h)
                    Next
                    _Hours = New System.Collections.ObjectModel.ReadOnlyCollection(Of AdvertLineHourAssignment)(hs)
                End If
                ' Raised even when value was Nothing and nothing changed.
                NotifyPropertyChanged("Hours")
            End Set
        End Property

        <System.Runtime.Serialization.IgnoreDataMember>
        Public ReadOnly Property DayOfWeekCaption As String
            Get
                ' Uses the current culture's day names. DayOfWeek values run from Sunday = 0,
                ' which matches GetDayName's input.
                Return System.Globalization.CultureInfo.CurrentCulture.DateTimeFormat.GetDayName(Me.DayOfWeek)
            End Get
        End Property

        <System.Runtime.Serialization.IgnoreDataMember>
        Default Public ReadOnly Property Item(hour As Integer) As AdvertLineHourAssignment
            Get
                ' Only hours 0 to 23 are accepted. The lookup is by position, so it depends on
                ' Hours already holding 24 slots in hour order.
                If hour < 0 OrElse hour > 23 Then
                    Throw New ArgumentOutOfRangeException(NameOf(hour))
                Else
                    Return Me.Hours(hour)
                End If
            End Get
        End Property

#Region "ACTUAL RANGE SETTINGS (INSTEAD OF HOUR LEVEL SETTINGS)"
        '2023aug30 these settings are applied instead of hour level settings
        Private _ARangeRequiredPlays As Integer?
        ''' <summary>
        ''' When the value is Nothing, both serializers leave it out of the output.
        ''' </summary>
        <System.Runtime.Serialization.DataMember(EmitDefaultValue:=False)>
        <Newtonsoft.Json.JsonProperty(NullValueHandling:=Newtonsoft.Json.NullValueHandling.Ignore)>
        Public Property ARangeRequiredPlays As Integer?
            Get
                Return _ARangeRequiredPlays
            End Get
            Set(value As Integer?)
                ' While the stored value is Nothing, every set assigns and notifies, even a set to
                ' Nothing. Otherwise it notifies only on a real change. Properties B to F follow
                ' the same rule.
                If Not Me._ARangeRequiredPlays.HasValue OrElse Not Me._ARangeRequiredPlays.Equals(value) Then
                    Me._ARangeRequiredPlays = value
                    NotifyPropertyChanged("ARangeRequiredPlays")
                End If
            End Set
        End Property
        Private _BRangeRequiredPlays As Integer?
        <System.Runtime.Serialization.DataMember(EmitDefaultValue:=False)>
        <Newtonsoft.Json.JsonProperty(NullValueHandling:=Newtonsoft.Json.NullValueHandling.Ignore)>
        Public Property BRangeRequiredPlays As Integer?
            Get
                Return _BRangeRequiredPlays
            End Get
            Set(value As Integer?)
                If Not Me._BRangeRequiredPlays.HasValue OrElse Not Me._BRangeRequiredPlays.Equals(value) Then
                    Me._BRangeRequiredPlays = value
                    NotifyPropertyChanged("BRangeRequiredPlays")
                End If
            End Set
        End Property
        Private _CRangeRequiredPlays As Integer?
        <System.Runtime.Serialization.DataMember(EmitDefaultValue:=False)>
        <Newtonsoft.Json.JsonProperty(NullValueHandling:=Newtonsoft.Json.NullValueHandling.Ignore)>
        Public Property CRangeRequiredPlays As Integer?
            Get
                Return _CRangeRequiredPlays
            End Get
            Set(value As Integer?)
                If Not Me._CRangeRequiredPlays.HasValue OrElse Not Me._CRangeRequiredPlays.Equals(value) Then
                    Me._CRangeRequiredPlays = value
                    NotifyPropertyChanged("CRangeRequiredPlays")
                End If
            End Set
        End Property
        Private _DRangeRequiredPlays As Integer?
        <System.Runtime.Serialization.DataMember(EmitDefaultValue:=False)>
        <Newtonsoft.Json.JsonProperty(NullValueHandling:=Newtonsoft.Json.NullValueHandling.Ignore)>
        Public Property DRangeRequiredPlays As Integer?
            Get
                Return _DRangeRequiredPlays
            End Get
            Set(value As Integer?)
                If Not Me._DRangeRequiredPlays.HasValue OrElse Not Me._DRangeRequiredPlays.Equals(value) Then
                    Me._DRangeRequiredPlays = value
                    NotifyPropertyChanged("DRangeRequiredPlays")
                End If
            End Set
        End Property
        Private _ERangeRequiredPlays As Integer?
        <System.Runtime.Serialization.DataMember(EmitDefaultValue:=False)>
        <Newtonsoft.Json.JsonProperty(NullValueHandling:=Newtonsoft.Json.NullValueHandling.Ignore)>
        Public Property ERangeRequiredPlays As Integer?
            Get
                Return _ERangeRequiredPlays
            End Get
            Set(value As Integer?)
                If Not Me._ERangeRequiredPlays.HasValue OrElse Not Me._ERangeRequiredPlays.Equals(value) Then
                    Me._ERangeRequiredPlays = value
                    NotifyPropertyChanged("ERangeRequiredPlays")
                End If
            End Set
        End Property
        Private _FRangeRequiredPlays As Integer?
        <System.Runtime.Serialization.DataMember(EmitDefaultValue:=False)>
        <Newtonsoft.Json.JsonProperty(NullValueHandling:=Newtonsoft.Json.NullValueHandling.Ignore)>
        Public Property FRangeRequiredPlays As Integer?
            Get
                Return _FRangeRequiredPlays
            End Get
            Set(value As Integer?)
                If Not Me._FRangeRequiredPlays.HasValue OrElse Not Me._FRangeRequiredPlays.Equals(value) Then
                    Me._FRangeRequiredPlays = value
                    NotifyPropertyChanged("FRangeRequiredPlays")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Comparing a Nothing count with 0 gives Nothing, which If treats as False, so a range
        ''' counts only when it is positive. If no range is set, the result depends on whether any
        ''' hour has a valid code. Hours must already be built.
        ''' </summary>
        <System.Runtime.Serialization.IgnoreDataMember>
        Public ReadOnly Property HasSettings As Boolean
            Get
                If ARangeRequiredPlays > 0 Then Return True
                If BRangeRequiredPlays > 0 Then Return True
                If CRangeRequiredPlays > 0 Then Return True
                If DRangeRequiredPlays > 0 Then Return True
                If ERangeRequiredPlays > 0 Then Return True
                If FRangeRequiredPlays > 0 Then Return True
                For Each h In Me.Hours
                    If h.HasSettings Then Return True
                Next
                Return False
            End Get
        End Property
#End Region

        ''' <summary>
        ''' Builds a dayAssignment element. LINQ to XML ignores added Nothing content, so absent
        ''' ranges add no element.
        ''' </summary>
        Public ReadOnly Property Xml As System.Xml.Linq.XElement
            Get
                Dim eleName As System.Xml.Linq.XName = System.Xml.Linq.XName.Get("dayAssignment", "")
                Dim el As New System.Xml.Linq.XElement(eleName)
                el.Add("")
                With el
                    .Add(XmlFn.ToXElement(Me.DayOfWeek, "dayOfWeek"))
                    .Add(If(Me.ARangeRequiredPlays.HasValue, XmlFn.ToXElement(Me.ARangeRequiredPlays.Value, "aRangePlays"), Nothing))
                    .Add(If(Me.BRangeRequiredPlays.HasValue, XmlFn.ToXElement(Me.BRangeRequiredPlays.Value, "bRangePlays"), Nothing))
                    .Add(If(Me.CRangeRequiredPlays.HasValue, XmlFn.ToXElement(Me.CRangeRequiredPlays.Value, "cRangePlays"), Nothing))
                    .Add(If(Me.DRangeRequiredPlays.HasValue, XmlFn.ToXElement(Me.DRangeRequiredPlays.Value, "dRangePlays"), Nothing))
                    .Add(If(Me.ERangeRequiredPlays.HasValue, XmlFn.ToXElement(Me.ERangeRequiredPlays.Value, "eRangePlays"), Nothing))
                    .Add(If(Me.FRangeRequiredPlays.HasValue, XmlFn.ToXElement(Me.FRangeRequiredPlays.Value, "fRangePlays"), Nothing))
                    ' Every slot is written, even those with a blank code, unlike HoursSerializer,
                    ' which writes only active slots.
                    If Me.Hours IsNot Nothing Then
                        For Each i In Me.Hours
                            ' Each slot is written as an hour element with index and plays
                            ' attributes. A blank code gives plays="".
                            .Add(System.Xml.Linq.XElement.Parse(String.Format("<hour index=""{0}"" plays=""{1}""></hour>", i.Hour, i.RequiredPlays)))
                        Next
                    End If
                End With
                Return el
            End Get
        End Property
        ''' <summary>
        ''' A Nothing element is ignored. The day keeps its current DayOfWeek when the element has
        ''' none.
        ''' </summary>
        Public Sub SetXml(ByVal el As System.Xml.Linq.XElement)
            If el IsNot Nothing Then
                Me.DayOfWeek = XmlFn.ReadSettingFromXml(Of DayOfWeek)(el, "dayOfWeek", Me.DayOfWeek)
                Dim value As Integer = XmlFn.ReadSettingFromXml(Of Integer)(el, "aRangePlays", 0)
                ' A missing or non-positive range is stored as 0, not Nothing. For example, with
                ' no aRangePlays, ARangeRequiredPlays becomes 0, HasSettings ignores it, and Xml
                ' then writes it back because HasValue is True.
                Me.ARangeRequiredPlays = If(value > 0, value, 0)
                value = XmlFn.ReadSettingFromXml(Of Integer)(el, "bRangePlays", 0)
                Me.BRangeRequiredPlays = If(value > 0, value, 0)
                value = XmlFn.ReadSettingFromXml(Of Integer)(el, "cRangePlays", 0)
                Me.CRangeRequiredPlays = If(value > 0, value, 0)
                value = XmlFn.ReadSettingFromXml(Of Integer)(el, "dRangePlays", 0)
                Me.DRangeRequiredPlays = If(value > 0, value, 0)
                value = XmlFn.ReadSettingFromXml(Of Integer)(el, "eRangePlays", 0)
                Me.ERangeRequiredPlays = If(value > 0, value, 0)
                value = XmlFn.ReadSettingFromXml(Of Integer)(el, "fRangePlays", 0)
                Me.FRangeRequiredPlays = If(value > 0, value, 0)

                ' Hour elements only update slots that already exist; Hours is not rebuilt here.
                ' Val reads the leading number of index, so "7" matches slot 7 and non-numeric
                ' text gives 0. An index that matches no slot is skipped. When two elements share
                ' an index, the later one wins.
                Dim els = el.Elements("hour")
                For Each e In els
                    Dim attr As System.Xml.Linq.XAttribute = e.Attribute("index")
                    If attr IsNot Nothing Then
                        For Each ha In Me.Hours
                            If ha.Hour = Val(attr.Value) Then
                                Dim plAttr As System.Xml.Linq.XAttribute = e.Attribute("plays")
                                ' A missing or blank plays attribute clears the slot's code.
                                If Not String.IsNullOrWhiteSpace(plAttr?.Value) Then
                                    ' The explicit String conversion of an XAttribute gives its
                                    ' value.
                                    ha.RequiredPlays = CType(plAttr, String)
                                Else
                                    ha.RequiredPlays = ""
                                End If
                            End If
                        Next
                    End If
                Next
            End If
        End Sub
        ''' <summary>
        ''' Declared Overloads rather than Overrides, so this version runs only when called through
        ''' this type. The output is the localised day name, then the 24 hour codes, then the six
        ''' range counts.
        ''' </summary>
        Public Overloads Function ToString() As String
            Dim s As String = String.Format("{0}: ", Me.DayOfWeekCaption)
            For hour As Integer = 0 To 23
                s &= Me.Hours(hour).RequiredPlays.Trim
                ' A hyphen follows every hour except 5, 11 and 17, so the codes fall into four
                ' runs of six. Hour 23 also gets one. With every code blank, the part after the
                ' caption is 21 hyphens.
                Select Case hour
                    Case 5, 11, 17
                    Case Else : s &= "-"
                End Select
            Next
            ' A Nothing range formats as empty text, giving for example "A: B:3".
            s &= String.Format(" (A:{0} B:{1} C:{2} D:{3} E:{4} F:{5})", Me.ARangeRequiredPlays, Me.BRangeRequiredPlays, Me.CRangeRequiredPlays, Me.DRangeRequiredPlays, Me.ERangeRequiredPlays, Me.FRangeRequiredPlays)
            Return s
        End Function
    End Class

    ''' <summary>
    ''' One hour slot. Its play code is a string rather than a number, and only codes found in
    ''' VALID_CHARS count as set.
    ''' </summary>
    <System.Runtime.Serialization.DataContract>
    <System.Diagnostics.DebuggerDisplay("Plays: {RequiredPlays}")>
    Public Class AdvertLineHourAssignment
        Implements System.ComponentModel.INotifyPropertyChanged

#Region "INotifyPropertyChanged"
        Public Event PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        Protected Friend Sub NotifyPropertyChanged(propName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
        End Sub
#End Region

        Private _Hour As Integer
        <System.Runtime.Serialization.DataMember>
        Public Property Hour As Integer
            Get
                Return Me._Hour
            End Get
            Set(value As Integer)
                If Not Me._Hour.Equals(value) Then
                    Me._Hour = value
                    NotifyPropertyChanged("Hour")
                End If
            End Set
        End Property

        ''' <summary>
        ''' HasSettings uses an ordinal substring test against this constant. That means "5", "12"
        ''' and "ABC" count as set, while "0", "G" and lowercase "a" do not.
        ''' </summary>
        Public Const VALID_CHARS As String = "123456789ABCDEF"

        Private _RequiredPlays As String = ""
        ''' <summary>
        ''' The data contract serializer omits the code only when it is Nothing. An empty string is
        ''' still written.
        ''' </summary>
        <System.Runtime.Serialization.DataMember(EmitDefaultValue:=False)>
        <System.ComponentModel.DefaultValue("")>
        Public Property RequiredPlays As String
            Get
                Return Me._RequiredPlays
            End Get
            Set(value As String)
                ' Only the exact text "0" is turned into blank, so it compares equal to no
                ' setting. "00" and " 0" are kept as they are.
                If value = "0" Then value = ""
                ' A Nothing current value is always replaced and notified.
                If Me._RequiredPlays Is Nothing OrElse Not Me._RequiredPlays.Equals(value) Then
                    Me._RequiredPlays = value
                    NotifyPropertyChanged("RequiredPlays")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.IgnoreDataMember>
        Public ReadOnly Property HasSettings As Boolean
            Get
                Return Not String.IsNullOrWhiteSpace(RequiredPlays) AndAlso VALID_CHARS.Contains(RequiredPlays)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The top-level settings for an advert line: a week assignment and a reference string, with
    ''' deserialization callbacks that control when the week assignment is created lazily.
    ''' </summary>
    <System.Runtime.Serialization.DataContract>
    Public Class AdvertLineSettings
        Implements System.ComponentModel.INotifyPropertyChanged

#Region "INotifyPropertyChanged"
        Public Event PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        Protected Friend Sub NotifyPropertyChanged(propName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
        End Sub
#End Region

        Private _WeekAssignment As AdvertLineWeekAssignment
        <System.Runtime.Serialization.DataMember>
        Public Property WeekAssignment As AdvertLineWeekAssignment
            Get
                ' Outside deserialization, the first read of a missing week assignment creates and
                ' initialises one. While loading, the getter returns the stored value unchanged,
                ' so a read during the load does not plant a default week that the serializer
                ' would then have to replace.
                If Not Me._IsDeserializing AndAlso Me._WeekAssignment Is Nothing Then
                    Me._WeekAssignment = New AdvertLineWeekAssignment
                    Me._WeekAssignment.Initialise()
                End If
                Return Me._WeekAssignment
            End Get
            Set(value As AdvertLineWeekAssignment)
                ' Setting Nothing is allowed. The next read outside deserialization then creates a
                ' fresh default week.
                If Me._WeekAssignment Is Nothing OrElse Not Me._WeekAssignment.Equals(value) Then
                    Me._WeekAssignment = value
                    NotifyPropertyChanged("WeekAssignment")
                End If
            End Set
        End Property

        Private _TheirReference As String
        <System.Runtime.Serialization.DataMember>
        Public Property TheirReference As String
            Get
                Return Me._TheirReference
            End Get
            Set(value As String)
                ' Like the week assignment, this always assigns and notifies while the stored
                ' value is Nothing.
                If Me._TheirReference Is Nothing OrElse Not Me._TheirReference.Equals(value) Then
                    Me._TheirReference = value
                    NotifyPropertyChanged("TheirReference")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Set True by OnDeserializing before members are read in, and set back to False by
        ''' OnDeserialized once loading ends. Only the WeekAssignment getter reads it.
        ''' </summary>
        Private _IsDeserializing As Boolean = False
        <System.Runtime.Serialization.OnDeserializing>
        Private Sub OnDeserializing(ByVal context As System.Runtime.Serialization.StreamingContext)
            Me._IsDeserializing = True
        End Sub
        <System.Runtime.Serialization.OnDeserialized>
        Private Sub OnDeserialized(ByVal context As System.Runtime.Serialization.StreamingContext)
            Me._IsDeserializing = False
        End Sub

    End Class
End Namespace
