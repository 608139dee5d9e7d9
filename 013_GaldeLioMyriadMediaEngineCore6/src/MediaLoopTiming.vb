' A loop within a media item: the span played over again, with its caption, how many times it
' loops and whether the end of the loop jumps to the end of the item. Written from its callers.
Imports System.Runtime.Serialization
Imports System.Xml.Linq

<DataContract>
Public Class MediaLoopTiming
  Inherits MediaTiming

  Public Sub New()
  End Sub

  Public Sub New(start As TimeSpan, ByVal [end] As TimeSpan)
    MyBase.New(start, [end])
  End Sub

  Public Sub New(start As TimeSpan, ByVal [end] As TimeSpan, mode As ModeEnum, maxLoops As Integer, jumpToEnd As Boolean)
    MyBase.New(start, [end])
    _Mode = mode
    _MaxLoops = maxLoops
    _JumpToEnd = jumpToEnd
  End Sub

  ''' <summary>
  ''' Whether a loop is taken when the item plays: an Always loop is switched on at cue time, an
  ''' Optional one only by the user.
  ''' </summary>
  Public Enum ModeEnum
    Normal = 0
    [Optional]
    Always
    Forward
  End Enum

  <DataMember(EmitDefaultValue:=False)>
  Public Property Mode As ModeEnum
    Get
      Return _Mode
    End Get
    Set(value As ModeEnum)
      If _Mode.Equals(value) Then Exit Property
      _Mode = value
      NotifyPropertyChanged("Mode")
    End Set
  End Property
  Private _Mode As ModeEnum

  ''' <summary>
  ''' Set while a player has this loop switched on; not stored.
  ''' </summary>
  <IgnoreDataMember>
  Public Property IsEnabledInPlayback As Boolean
    Get
      Return _IsEnabledInPlayback
    End Get
    Set(value As Boolean)
      If _IsEnabledInPlayback.Equals(value) Then Exit Property
      _IsEnabledInPlayback = value
      NotifyPropertyChanged("IsEnabledInPlayback")
    End Set
  End Property
  Private _IsEnabledInPlayback As Boolean

  <DataMember(EmitDefaultValue:=False)>
  Public Property Caption As String
    Get
      Return _Caption
    End Get
    Set(value As String)
      If _Caption IsNot Nothing AndAlso _Caption.Equals(value) Then Exit Property
      _Caption = value
      NotifyPropertyChanged("Caption")
    End Set
  End Property
  Private _Caption As String = ""

  <DataMember(EmitDefaultValue:=False)>
  Public Property MaxLoops As Integer
    Get
      Return _MaxLoops
    End Get
    Set(value As Integer)
      If _MaxLoops.Equals(value) Then Exit Property
      _MaxLoops = value
      NotifyPropertyChanged("MaxLoops")
    End Set
  End Property
  Private _MaxLoops As Integer

  <DataMember(EmitDefaultValue:=False)>
  Public Property JumpToEnd As Boolean
    Get
      Return _JumpToEnd
    End Get
    Set(value As Boolean)
      If _JumpToEnd.Equals(value) Then Exit Property
      _JumpToEnd = value
      NotifyPropertyChanged("JumpToEnd")
    End Set
  End Property
  Private _JumpToEnd As Boolean

  Public Overrides Function HasSettings() As Boolean
    Return MyBase.HasSettings() OrElse _Mode <> ModeEnum.Normal OrElse _MaxLoops <> 0 OrElse _JumpToEnd OrElse Not String.IsNullOrEmpty(_Caption)
  End Function

  Public Overrides Function GetXml() As XElement
    Dim xml = MyBase.GetXml()
    xml.Name = XName.Get("loopInfo")
    xml.Add(If(String.IsNullOrWhiteSpace(_Caption), Nothing, _Caption.ToXElementCData("caption")))
    xml.Add(_Mode.ToXElement("mode"))
    xml.Add(_MaxLoops.ToXElement("maxLoops"))
    xml.Add(If(_JumpToEnd, _JumpToEnd.ToXElement("jumpToEnd"), Nothing))
    Return xml
  End Function

  Public Overrides Function SetXml(loopX As XElement) As Boolean
    If Not MyBase.SetXml(loopX) Then Return False
    Caption = ReadSettingFromXml(loopX, "caption", "")
    Mode = ReadSettingFromXml(loopX, "mode", ModeEnum.Normal)
    MaxLoops = ReadSettingFromXml(loopX, "maxLoops", 0)
    JumpToEnd = ReadSettingFromXml(loopX, "jumpToEnd", False)
    Return True
  End Function

  Public Overrides Function Equals(obj As Object) As Boolean
    Dim other = TryCast(obj, MediaLoopTiming)
    If other Is Nothing OrElse Not MyBase.Equals(obj) Then Return False
    Return _Mode = other._Mode AndAlso _MaxLoops = other._MaxLoops AndAlso _JumpToEnd = other._JumpToEnd AndAlso String.Equals(_Caption, other._Caption)
  End Function

  Public Overrides Function GetHashCode() As Integer
    Return MyBase.GetHashCode()
  End Function

  ''' <summary>
  ''' True when another loop's range shares time with this one (touching ends do not); a loop
  ''' never overlaps itself.
  ''' </summary>
  Public Function Overlaps(other As MediaLoopTiming) As Boolean
    If other Is Nothing OrElse other Is Me Then Return False
    Return Start < other.End AndAlso other.Start < [End]
  End Function
End Class
