Imports System.Runtime.Serialization
Imports System.Xml.Linq
Imports GaldeLio.MyriadCore6
Imports System.ComponentModel

'''<summary>
''' Description:    Store Media Copyright information
''' Created Date:   2010/08/18
''' </summary>
<DataContract>
Public Class MediaCopyright
    Implements INotifyPropertyChanged
    ''' <summary>
    ''' Listeners get the property name as a string literal from each setter, so renaming a property
    ''' without changing its literal leaves bound listeners watching a name that is never raised.
    ''' </summary>
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>Create a property changed event.</summary>
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        ' The event is raised on the caller's thread, and every handler runs before the setter
        ' that triggered it returns.
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
    End Sub

    ''' <summary>Start time for this Copyright</summary>
    <DataMember(EmitDefaultValue:=False)> Public Property StartOffset As TimeSpan
        Get
            Return _StartOffset
        End Get
        Set(value As TimeSpan)
            ' TimeSpan equality compares ticks, so assigning the same offset again stores nothing
            ' and raises no event.
            If Not value.Equals(_StartOffset) Then
                _StartOffset = value
                NotifyPropertyChanged("StartOffset")
            End If
        End Set
    End Property
    Private _StartOffset As TimeSpan


    ''' <summary>Per-Music Copyright Title</summary>
    <DataMember(EmitDefaultValue:=False)> Public Property [CopyrightTitle] As String
        Get
            Return _CopyrightTitle
        End Get
        Set(value As String)
            ' The change test is skipped while the stored value is Nothing: assigning Nothing to a
            ' field that is already Nothing still raises PropertyChanged. When a value is stored,
            ' assigning Nothing compares unequal, so the field is cleared and the event fires. The
            ' same pattern is repeated in every string property below.
            If _CopyrightTitle Is Nothing OrElse Not _CopyrightTitle.Equals(value) Then
                _CopyrightTitle = value
                NotifyPropertyChanged("CopyrightTitle")
            End If
        End Set
    End Property
    Private _CopyrightTitle As String = Nothing


    ''' <summary>Per-Music Artist/Perfomer Name</summary>
    <DataMember(EmitDefaultValue:=False)> Public Property [Performer] As String
        Get
            Return _Performer
        End Get
        Set(value As String)
            If _Performer Is Nothing OrElse Not _Performer.Equals(value) Then
                _Performer = value
                NotifyPropertyChanged("Performer")
            End If
        End Set
    End Property
    Private _Performer As String = Nothing


    ''' <summary>Per-Music Recording Number</summary>
    <DataMember(EmitDefaultValue:=False)> Public Property [RecordingNumber] As String
        Get
            Return _RecordingNumber
        End Get
        Set(value As String)
            If _RecordingNumber Is Nothing OrElse Not _RecordingNumber.Equals(value) Then
                _RecordingNumber = value
                NotifyPropertyChanged("RecordingNumber")
            End If
        End Set
    End Property
    Private _RecordingNumber As String = Nothing


    ''' <summary>Per-Music Record Label</summary>
    <DataMember(EmitDefaultValue:=False)> Public Property [RecordLabel] As String
        Get
            Return _RecordLabel
        End Get
        Set(value As String)
            If _RecordLabel Is Nothing OrElse Not _RecordLabel.Equals(value) Then
                _RecordLabel = value
                NotifyPropertyChanged("RecordLabel")
            End If
        End Set
    End Property
    Private _RecordLabel As String = Nothing


    ''' <summary>Per-Music ISRC</summary>
    <DataMember(EmitDefaultValue:=False)> Public Property [ISRC] As String
        Get
            Return _ISRC
        End Get
        Set(value As String)
            If _ISRC Is Nothing OrElse Not _ISRC.Equals(value) Then
                _ISRC = value
                NotifyPropertyChanged("ISRC")
            End If
        End Set
    End Property
    Private _ISRC As String = Nothing


    ''' <summary>Per-Music Licence Identifier</summary>
    <DataMember(EmitDefaultValue:=False)> Public Property [License] As String
        Get
            Return _License
        End Get
        Set(value As String)
            If _License Is Nothing OrElse Not _License.Equals(value) Then
                _License = value
                NotifyPropertyChanged("License")
            End If
        End Set
    End Property
    Private _License As String = Nothing


    ''' <summary>Per-Music Composer</summary>
    <DataMember(EmitDefaultValue:=False)> Public Property [Composer] As String
        Get
            Return _Composer
        End Get
        Set(value As String)
            If _Composer Is Nothing OrElse Not _Composer.Equals(value) Then
                _Composer = value
                NotifyPropertyChanged("Composer")
            End If
        End Set
    End Property
    Private _Composer As String = Nothing


    ''' <summary>Per-Music Lyricist</summary>
    <DataMember(EmitDefaultValue:=False)> Public Property [Lyricist] As String
        Get
            Return _Lyricist
        End Get
        Set(value As String)
            If _Lyricist Is Nothing OrElse Not _Lyricist.Equals(value) Then
                _Lyricist = value
                NotifyPropertyChanged("Lyricist")
            End If
        End Set
    End Property
    Private _Lyricist As String = Nothing


    ''' <summary>Per-Music Publisher</summary>
    <DataMember(EmitDefaultValue:=False)> Public Property [Publisher] As String
        Get
            Return _Publisher
        End Get
        Set(value As String)
            If _Publisher Is Nothing OrElse Not _Publisher.Equals(value) Then
                _Publisher = value
                NotifyPropertyChanged("Publisher")
            End If
        End Set
    End Property
    Private _Publisher As String = Nothing


    ''' <summary>Per-Music Promoter</summary>
    <DataMember(EmitDefaultValue:=False)> Public Property [Promoter] As String
        Get
            Return _Promoter
        End Get
        Set(value As String)
            If _Promoter Is Nothing OrElse Not _Promoter.Equals(value) Then
                _Promoter = value
                NotifyPropertyChanged("Promoter")
            End If
        End Set
    End Property
    Private _Promoter As String = Nothing


    ''' <summary>Per-Music Address</summary>
    <DataMember(EmitDefaultValue:=False)> Public Property [Address] As String
        Get
            Return _Address
        End Get
        Set(value As String)
            If _Address Is Nothing OrElse Not _Address.Equals(value) Then
                _Address = value
                NotifyPropertyChanged("Address")
            End If
        End Set
    End Property
    Private _Address As String = Nothing


    ''' <summary>Per-Music PRS</summary>
    <DataMember(EmitDefaultValue:=False)> Public Property [PRS] As String
        Get
            Return _PRS
        End Get
        Set(value As String)
            If _PRS Is Nothing OrElse Not _PRS.Equals(value) Then
                _PRS = value
                NotifyPropertyChanged("PRS")
            End If
        End Set
    End Property
    Private _PRS As String = Nothing


    ''' <summary>False if the click is derived from the music duration unless overriden. True to override.</summary>
    Public Property [HasTotalDurationOverride] As Boolean
        Get
            ' The flag has no DataMember attribute, so DataContract serialization does not carry
            ' it. In XML it is written only implicitly, as the presence of a totalDuration
            ' element, and SetXml sets it to True when that element holds a positive value.
            Return _HasTotalDuration 'Note this is the total duration this click (mainly if the total duration is overriden.)
        End Get
        Set(value As Boolean)
            If Not _HasTotalDuration.Equals(value) Then
                _HasTotalDuration = value
                NotifyPropertyChanged("HasTotalDurationOverride")
            End If
        End Set
    End Property
    Private _HasTotalDuration As Boolean

    ''' <summary>Total duration (including music and blanking). Only valid if <see cref="HasTotalDurationOverride" /> is true. </summary>
    <DataMember(EmitDefaultValue:=False)> Public Property [TotalDuration] As TimeSpan
        Get
            Return _TotalDuration 'this total duration is only set if its overriden. 
        End Get
        Set(value As TimeSpan)
            ' Setting a duration does not set its override flag. The value is kept either way, but
            ' the Xml property writes it only while HasTotalDurationOverride is True.
            If Not _TotalDuration.Equals(value) Then
                _TotalDuration = value
                NotifyPropertyChanged("TotalDuration")
            End If
        End Set
    End Property
    Private _TotalDuration As TimeSpan ' Note this is the TotalDuration this custom duration item (mainly if the total duration is overriden.)

    ''' <summary>False if the click is derived from the music duration unless overriden. True to override.</summary>
    Public Property [HasMusicDurationOverride] As Boolean
        Get
            Return _HasMusicDurationOverride 'Note this is the total duration this click (mainly if the total duration is overriden.)
        End Get
        Set(value As Boolean)
            ' As with the total-duration flag, this one is not a data member. SetXml only ever
            ' sets it to True, never back to False.
            If Not _HasMusicDurationOverride.Equals(value) Then
                _HasMusicDurationOverride = value
                NotifyPropertyChanged("HasMusicDurationOverride")
            End If
        End Set
    End Property
    Private _HasMusicDurationOverride As Boolean


    ''' <summary>Music duration. Only valid if <see cref="HasMusicDurationOverride" /> is true. </summary>
    <DataMember(EmitDefaultValue:=False)> Public Property [MusicDuration] As TimeSpan
        Get
            Return _MusicDuration 'this music duration is only set if its overriden. 
        End Get
        Set(value As TimeSpan)
            ' HasContent counts a nonzero MusicDuration even when HasMusicDurationOverride is
            ' False, while the Xml property omits the value in that case.
            If Not _MusicDuration.Equals(value) Then
                _MusicDuration = value
                NotifyPropertyChanged("MusicDuration")
            End If
        End Set
    End Property
    Private _MusicDuration As TimeSpan


    ''' <summary>
    ''' The four custom fields share the element name "custom" in XML and are told apart by an
    ''' "index" attribute from 1 to 4.
    ''' </summary>
    <DataMember(EmitDefaultValue:=False)> Public Property [Custom1] As String
        Get
            Return _Custom1
        End Get
        Set(value As String)
            If _Custom1 Is Nothing OrElse Not _Custom1.Equals(value) Then
                _Custom1 = value
                NotifyPropertyChanged("Custom1")
            End If
        End Set
    End Property
    Private _Custom1 As String = Nothing

    <DataMember(EmitDefaultValue:=False)> Public Property [Custom2] As String
        Get
            Return _Custom2
        End Get
        Set(value As String)
            If _Custom2 Is Nothing OrElse Not _Custom2.Equals(value) Then
                _Custom2 = value
                NotifyPropertyChanged("Custom2")
            End If
        End Set
    End Property
    Private _Custom2 As String = Nothing

    <DataMember(EmitDefaultValue:=False)> Public Property [Custom3] As String
        Get
            Return _Custom3
        End Get
        Set(value As String)
            If _Custom3 Is Nothing OrElse Not _Custom3.Equals(value) Then
                _Custom3 = value
                NotifyPropertyChanged("Custom3")
            End If
        End Set
    End Property
    Private _Custom3 As String = Nothing

    <DataMember(EmitDefaultValue:=False)> Public Property [Custom4] As String
        Get
            Return _Custom4
        End Get
        Set(value As String)
            If _Custom4 Is Nothing OrElse Not _Custom4.Equals(value) Then
                _Custom4 = value
                NotifyPropertyChanged("Custom4")
            End If
        End Set
    End Property
    Private _Custom4 As String = Nothing


    ''' <summary>
    ''' Returns true if any copyright details have been set.
    ''' </summary>
    ''' <returns></returns>
    Public Function [HasContent]() As Boolean
        ' VB string comparison treats Nothing as an empty string, so a field that is Nothing or ""
        ' gives False and any non-empty text gives True. The checks return at the first field that
        ' is set, and their order does not change the result.
        If _CopyrightTitle > "" Then
            Return True
        ElseIf _Performer > "" Then
            Return True
        ElseIf _Composer > "" Then
            Return True
        ElseIf _Lyricist > "" Then
            Return True
        ElseIf _Promoter > "" Then
            Return True
        ElseIf _Publisher > "" Then
            Return True
        ElseIf _ISRC > "" Then
            Return True
        ElseIf _RecordingNumber > "" Then
            Return True
        ElseIf _RecordLabel > "" Then
            Return True
        ElseIf _PRS > "" Then
            Return True
        ElseIf _License > "" Then
            Return True
        ElseIf _Address > "" Then
            Return True
        ElseIf _MusicDuration <> TimeSpan.Zero Then
            Return True
        ElseIf _TotalDuration <> TimeSpan.Zero Then
            Return True
        ElseIf _Custom1 > "" Then
            Return True
        ElseIf _Custom2 > "" Then
            Return True
        ElseIf _Custom3 > "" Then
            Return True
        ElseIf _Custom4 > "" Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' The serializer calls this hook after DataContract deserialization. Its body is empty, so the
    ''' object holds only what the data members carried, and both override flags are left False.
    ''' </summary>
    <OnDeserialized()>
    Friend Sub OnDeserializedMethod([context] As StreamingContext)
    End Sub

    ''' <summary>
    ''' The property is marked IgnoreDataMember so that DataContract serialization does not emit the
    ''' XML form a second time. A new XElement is built on each read, so changes made to the
    ''' returned element do not affect this object.
    ''' </summary>
    <IgnoreDataMember()> ReadOnly Property Xml As XElement
        Get
            'XElement.Add ignores null contents if used inline.
            Dim copyrightX As New XElement("copyright")
            ' The start offset is written even when it is zero, unlike the duration elements
            ' below.
            copyrightX.Add(XmlFn.ToXElement(_StartOffset, "startOffset"))
            copyrightX.Add(XmlFn.ToXElementCData(_CopyrightTitle, "copyrightTitle"))
            copyrightX.Add(XmlFn.ToXElementCData(_Performer, "performer"))
            copyrightX.Add(XmlFn.ToXElementCData(_Composer, "composer"))
            copyrightX.Add(XmlFn.ToXElementCData(_Lyricist, "lyricist"))
            copyrightX.Add(XmlFn.ToXElementCData(_Promoter, "promoter"))
            copyrightX.Add(XmlFn.ToXElementCData(_Publisher, "publisher"))
            copyrightX.Add(XmlFn.ToXElementCData(_ISRC, "isrc"))
            copyrightX.Add(XmlFn.ToXElementCData(_RecordingNumber, "recordingNumber"))
            copyrightX.Add(XmlFn.ToXElementCData(_RecordLabel, "recordLabel"))
            copyrightX.Add(XmlFn.ToXElementCData(_PRS, "prs"))
            copyrightX.Add(XmlFn.ToXElementCData(_License, "license"))
            copyrightX.Add(XmlFn.ToXElementCData(_Address, "address"))
            ' If() yields Nothing when the flag is False, and XElement.Add skips Nothing, so a
            ' duration element appears only while its override is on. This matches SetXml, which
            ' turns the flag back on when it reads a positive value.
            copyrightX.Add(If(_HasMusicDurationOverride = False, Nothing, XmlFn.ToXElement(_MusicDuration, "musicDuration")))
            copyrightX.Add(If(_HasTotalDuration = False, Nothing, XmlFn.ToXElement(_TotalDuration, "totalDuration")))
            ' Each custom value is written under the same element name with its own index
            ' attribute. SetXml dispatches on that index, so the attribute value must stay in step
            ' with the Select Case there.
            copyrightX.Add(XmlFn.ToXElementCData(_Custom1, "custom", New XAttribute("index", "1")))
            copyrightX.Add(XmlFn.ToXElementCData(_Custom2, "custom", New XAttribute("index", "2")))
            copyrightX.Add(XmlFn.ToXElementCData(_Custom3, "custom", New XAttribute("index", "3")))
            copyrightX.Add(XmlFn.ToXElementCData(_Custom4, "custom", New XAttribute("index", "4")))
            Return copyrightX
        End Get
    End Property

    Public Function SetXml(ByVal copyrightX As XElement)
        If copyrightX Is Nothing Then Return False
        If copyrightX.Name.LocalName.ToLower <> "copyright" Then Return False

        ' Each read passes the property's current value as its last argument, and the result is
        ' assigned back through the setter.
        StartOffset = XmlFn.ReadSettingFromXml(Of TimeSpan)(copyrightX, "startOffset", StartOffset)

        ' The string fields are read in the same order in which the Xml property writes them.
        CopyrightTitle = XmlFn.ReadSettingFromXml(copyrightX, "copyrightTitle", CopyrightTitle)
        Performer = XmlFn.ReadSettingFromXml(copyrightX, "performer", Performer)
        Composer = XmlFn.ReadSettingFromXml(copyrightX, "composer", Composer)
        Lyricist = XmlFn.ReadSettingFromXml(copyrightX, "lyricist", Lyricist)
        Promoter = XmlFn.ReadSettingFromXml(copyrightX, "promoter", Promoter)
        Publisher = XmlFn.ReadSettingFromXml(copyrightX, "publisher", Publisher)
        ISRC = XmlFn.ReadSettingFromXml(copyrightX, "isrc", ISRC)
        RecordingNumber = XmlFn.ReadSettingFromXml(copyrightX, "recordingNumber", RecordingNumber)
        RecordLabel = XmlFn.ReadSettingFromXml(copyrightX, "recordLabel", RecordLabel)
        PRS = XmlFn.ReadSettingFromXml(copyrightX, "prs", PRS)
        License = XmlFn.ReadSettingFromXml(copyrightX, "license", License)
        Address = XmlFn.ReadSettingFromXml(copyrightX, "address", Address)

        Dim musicDurationValue = XmlFn.ReadSettingFromXml(Of TimeSpan)(copyrightX, "musicDuration", MusicDuration)
        ' Only a positive value turns the override on. A value of zero or less leaves both the
        ' flag and the stored duration as they were, so reading an element never clears an
        ' existing override.
        If musicDurationValue > TimeSpan.Zero Then
            HasMusicDurationOverride = True
            MusicDuration = musicDurationValue
        End If

        Dim totalDurationValue = XmlFn.ReadSettingFromXml(Of TimeSpan)(copyrightX, "totalDuration", TotalDuration)
        ' This follows the same rule as the music duration: for example, a totalDuration of
        ' 00:03:30 sets HasTotalDurationOverride to True and stores 3.5 minutes.
        If totalDurationValue > TimeSpan.Zero Then
            HasTotalDurationOverride = True
            TotalDuration = totalDurationValue
        End If

        ' Only direct children named "custom" are visited, and the ToList snapshot keeps the loop
        ' independent of the element tree while the setters run.
        For Each customX In copyrightX.Elements("custom").ToList
            Dim attrib As XAttribute = customX.Attributes("index").FirstOrDefault
            ' An entry without an index attribute is skipped, and the custom fields it would have
            ' set keep their values.
            If attrib IsNot Nothing Then
                ' Val reads the leading number and CInt rounds it: "2" gives 2, "2.6" gives 3, and
                ' "abc" gives 0. Any result outside 1 to 4 matches no case and the entry is
                ' ignored.
                Select Case CInt(Val(attrib.Value))
                    ' Value returns the element's full text content, CDATA included. If two
                    ' entries share an index, the later one wins.
                    Case 1 : Custom1 = customX.Value
                    Case 2 : Custom2 = customX.Value
                    Case 3 : Custom3 = customX.Value
                    Case 4 : Custom4 = customX.Value
                End Select
            End If
        Next

        ' Custom fields missing from the element keep their previous values, because nothing here
        ' clears them.
        Return True
    End Function


End Class

''' <summary>
''' Describes one kind of custom field: an integer type code, a display description, and the kind of
''' value the field holds, taken from Media.MediaFieldValueTypeEnum.
''' </summary>
Public Class MediaCustomFieldType
    Public Property FieldType As Integer
    Public Property Description As String
    Public Property FieldValueType As Media.MediaFieldValueTypeEnum

    ''' <summary>
    ''' A parameterless constructor allows creation through object initializers and serializers. The
    ''' properties stay at their defaults: 0, Nothing, and the enum's zero value.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Copies the three arguments into the matching properties without checking them, so a Nothing
    ''' description is stored as given.
    ''' </summary>
    Public Sub New(type As Integer, description As String, valueType As Media.MediaFieldValueTypeEnum)
        Me.FieldType = type
        Me.Description = description
        Me.FieldValueType = valueType
    End Sub
End Class
