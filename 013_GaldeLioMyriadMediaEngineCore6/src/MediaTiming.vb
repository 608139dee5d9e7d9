' A span of a media item (media length, intro, extro, hook, a segment to play): start, middle and
' end times, each with the media id it was taken from. Written from the members its callers use.
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports System.Xml.Linq

<DebuggerDisplay("{Start} - {End}")>
<DataContract>
Public Class MediaTiming
  Implements INotifyPropertyChanged

  Public Sub New()
  End Sub

  Public Sub New(start As TimeSpan, ByVal [end] As TimeSpan)
    Me.SetStartAndEnd(start, [end])
  End Sub

  <DataMember(EmitDefaultValue:=False, Order:=1)>
  Public Property Start() As TimeSpan
    Get
      Return _Start
    End Get
    Set(ByVal value As TimeSpan)
      If _Start.Equals(value) Then Exit Property
      _Start = value
      ' A start after the end pulls the end along: a zero length span.
      If _Start > _End Then
        _End = _Start
        NotifyPropertyChanged("End")
      End If
      NotifyPropertyChanged("Start")
      NotifyPropertyChanged("Length")
    End Set
  End Property
  Private _Start As TimeSpan

  <DataMember(EmitDefaultValue:=False, Order:=2)>
  Public Property Middle() As TimeSpan
    Get
      Return _Middle
    End Get
    Set(ByVal value As TimeSpan)
      If _Middle.Equals(value) Then Exit Property
      _Middle = value
      NotifyPropertyChanged("Middle")
    End Set
  End Property
  Private _Middle As TimeSpan

  <DataMember(EmitDefaultValue:=False, Order:=0)>
  Public Property [End]() As TimeSpan
    Get
      Return _End
    End Get
    Set(ByVal value As TimeSpan)
      If _End.Equals(value) Then Exit Property
      _End = value
      ' An end before the start pulls the start back to it.
      If _End < _Start Then
        _Start = _End
        NotifyPropertyChanged("Start")
      End If
      NotifyPropertyChanged("End")
      NotifyPropertyChanged("Length")
    End Set
  End Property
  Private _End As TimeSpan

  <DataMember(EmitDefaultValue:=False)>
  Public Property StartMediaId As Integer
    Get
      Return _StartMediaId
    End Get
    Set(value As Integer)
      If _StartMediaId.Equals(value) Then Exit Property
      _StartMediaId = value
      NotifyPropertyChanged("StartMediaId")
    End Set
  End Property
  Private _StartMediaId As Integer

  <DataMember(EmitDefaultValue:=False)>
  Public Property MiddleMediaId As Integer
    Get
      Return _MiddleMediaId
    End Get
    Set(value As Integer)
      If _MiddleMediaId.Equals(value) Then Exit Property
      _MiddleMediaId = value
      NotifyPropertyChanged("MiddleMediaId")
    End Set
  End Property
  Private _MiddleMediaId As Integer

  <DataMember(EmitDefaultValue:=False)>
  Public Property EndMediaId As Integer
    Get
      Return _EndMediaId
    End Get
    Set(value As Integer)
      If _EndMediaId.Equals(value) Then Exit Property
      _EndMediaId = value
      NotifyPropertyChanged("EndMediaId")
    End Set
  End Property
  Private _EndMediaId As Integer

  <IgnoreDataMember>
  Public ReadOnly Property Length() As TimeSpan
    Get
      Return _End - _Start
    End Get
  End Property

  Public ReadOnly Property HasLength() As Boolean
    Get
      Return _End > _Start
    End Get
  End Property

  Public Sub SetStartAndEnd(newStart As TimeSpan, newEnd As TimeSpan)
    ' The end is moved first when the span moves later, so the start never pulls it back.
    If newStart > _End Then
      [End] = newEnd
      Start = newStart
    Else
      Start = newStart
      [End] = newEnd
    End If
  End Sub

  ''' <summary>
  ''' Takes the times of another span (Nothing leaves this one as it is).
  ''' </summary>
  Public Sub SetStartAndEnd(timing As MediaTiming)
    If timing Is Nothing Then Return
    SetStartAndEnd(timing.Start, timing.End)
    Middle = timing.Middle
  End Sub

  ''' <summary>
  ''' True when any time or media id is set; a span of all zeroes is not written out.
  ''' </summary>
  Public Overridable Function HasSettings() As Boolean
    Return _Start <> TimeSpan.Zero OrElse _Middle <> TimeSpan.Zero OrElse _End <> TimeSpan.Zero OrElse
      _StartMediaId <> 0 OrElse _MiddleMediaId <> 0 OrElse _EndMediaId <> 0
  End Function

  Public Overridable Function GetXml() As XElement
    Dim xml = New XElement(XName.Get("timing"))
    xml.Add(GetStartXml())
    xml.Add(If(_Middle = TimeSpan.Zero, Nothing, _Middle.ToXElement("middle")))
    xml.Add(If(_MiddleMediaId = 0, Nothing, _MiddleMediaId.ToXElement("middleMediaId")))
    xml.Add(_End.ToXElement("end"))
    xml.Add(If(_EndMediaId = 0, Nothing, _EndMediaId.ToXElement("endMediaId")))
    Return xml
  End Function

  ''' <summary>
  ''' The start alone (an extro keeps only its start; its end is the media end).
  ''' </summary>
  Public Function GetStartXml() As XElement()
    Return {_Start.ToXElement("start"), If(_StartMediaId = 0, Nothing, _StartMediaId.ToXElement("startMediaId"))}
  End Function

  Public Overridable Function SetXml(timingX As XElement) As Boolean
    If timingX Is Nothing Then Return False
    If Not timingX.HasElements Then Return False
    Dim newStart = ReadSettingFromXml(timingX, "start", TimeSpan.Zero)
    SetStartAndEnd(newStart, ReadSettingFromXml(timingX, "end", Max(newStart, _End)))
    Middle = ReadSettingFromXml(timingX, "middle", TimeSpan.Zero)
    StartMediaId = ReadSettingFromXml(timingX, "startMediaId", 0)
    MiddleMediaId = ReadSettingFromXml(timingX, "middleMediaId", 0)
    EndMediaId = ReadSettingFromXml(timingX, "endMediaId", 0)
    Return True
  End Function

  Public Overrides Function Equals(obj As Object) As Boolean
    Dim other = TryCast(obj, MediaTiming)
    If other Is Nothing Then Return False
    Return _Start = other._Start AndAlso _Middle = other._Middle AndAlso _End = other._End AndAlso
      _StartMediaId = other._StartMediaId AndAlso _MiddleMediaId = other._MiddleMediaId AndAlso _EndMediaId = other._EndMediaId
  End Function

  Public Overrides Function GetHashCode() As Integer
    Return _Start.GetHashCode Xor _End.GetHashCode
  End Function

  Public Overrides Function ToString() As String
    Return String.Format("{0} - {1}", _Start, _End)
  End Function

#Region "INotifyPropertyChanged Members"
  Public Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

  Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
    RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
  End Sub
#End Region
End Class
