' Reads timing data from the tail of a file. It loads the last 1024 bytes, finds the HEAD marker,
' decodes an end time and an extro offset from fixed byte offsets after that marker, and then
' parses the text list of cue points that follows the cue points marker. ReadFromFile fills a
' fresh InfoClass and publishes it through Info only on success. PatternAt gives the marker's byte
' position for the binary reads, while an ASCII copy of the buffer drives the text parsing.
Imports System.IO
Imports System.Text
Imports GaldeLio.Common6

Public Class RadioHostFileReader
  Private Const READ_OFFSET As Integer = 1024
  Private Const START_MARKER As String = "HEAD"
  Private Const END_MARKER As String = "TCH"
  Private Const CUEPOINTS_MARKER as String = "128128"

  Private _info As InfoClass
  Public ReadOnly Property Info As InfoClass
    Get
      Return _Info
    End Get
  End Property
  Public Structure CuePoint
    Enum CuePointTypeEnum
      TalkTime = 0
      TalkTimeStart = 1
      TalkTimeEnd = 2
      RefrainStart = 3
      RefrainEnd = 4
    End Enum
    Public Property Type As CuePointTypeEnum
    Public Property Value As Integer
    Public Sub New(type As Integer, value As Integer)
      Me.Type = type
      Me.Value = value
    End Sub
    Public ReadOnly Property CueTime() As TimeSpan
      Get
        ' For example, Value 21 gives (21 - 1) / 2 / 10 = 1 second, and Value 1 gives zero.
        Return TimeSpan.FromSeconds((Me.Value - 1) / 2 / 10)
      End Get
    End Property
  End Structure
  Public Class InfoClass
    ''' <summary>
    ''' Minus one second means the value was not found. ReadFromFile overwrites it only when the
    ''' stored count is positive.
    ''' </summary>
    Public Property [End] As TimeSpan = TimeSpan.FromSeconds(-1)
    Public Property ExtroOffset As TimeSpan = TimeSpan.FromSeconds(-1)
    Public Property CuePoints As List(Of CuePoint) = New List(Of CuePoint)
  End Class
  Public Function ReadFromFile(file As String) As Boolean
    EnterMethod2(DebugMode.ExtremeDebug, "", "ReadFromFile", "D:\Developer\Repos\MyriadPlayout6\MyriadMediaEngineCore6\MediaItems\RadioHostFileReader.vb", 51)
    Try
      ' Cleared first, so after a False return or an exception Info is Nothing.
      _Info = Nothing
      Dim myInfo = New InfoClass()
      Dim buffer() = New Byte(READ_OFFSET - 1) {} 'read the last 1024 bytes/characters
      Dim length As Integer

      'check if we have a valid file
      Using fs = New FileStream(file, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
        fs.Seek(-1 * READ_OFFSET, SeekOrigin.End)
        length = fs.Read(buffer, 0, READ_OFFSET)
      End Using

      If length < READ_OFFSET Then Return False

      'convert the buffer to ASCII
      Dim p as String = Encoding.ASCII.GetString(buffer)

      'check if we find our start marker in the string
      If Not p.Contains(START_MARKER) Then Return False

      Dim startIndex As Integer = -1
      Try
        ' The first byte position of HEAD is the base for the binary reads below. If there is no
        ' match, First throws and the result is False.
        startIndex = PatternAt(buffer, Encoding.ASCII.GetBytes(START_MARKER)).First
      Catch ex As Exception
        Return False
      End Try

      'remove the start 0x??22 and (!) any trails after 0xFF00FF
      p = p.Substring(p.IndexOf(START_MARKER))
      If  p.IndexOf(END_MARKER) > 0 Then
        p = p.Substring(0, p.IndexOf(END_MARKER))
      End If

      'find the (absolute) OverlayEnd time
      'offset to UInt16 is 8
      Try
        ' Two bytes at startIndex + 8 in machine byte order, counted in twentieths of a second;
        ' for example, 200 gives 200 * 5 / 100 = 10 seconds. If the offset runs past the buffer,
        ' the error is reported and parsing goes on.
        Dim end5ths = BitConverter.ToUInt16(buffer, startIndex + 8)
        If end5ths > 0 Then
          myInfo.End = TimeSpan.FromSeconds((end5ths * 5) / 100)
        End If
      Catch ex As Exception
        ReportError("reading the END value", ex, True)
      End Try
      '...and the recording OverlayExtroOffset time
      'offset to Int16 is 20 = 9e
      Try
        Dim extro5ths = BitConverter.ToInt16(buffer, startIndex + 20)
        If extro5ths > 0 Then
          ' Stored as a negative span; for example, 40 gives -2 seconds. A count that is zero or
          ' negative keeps the default.
          myInfo.ExtroOffset = TimeSpan.FromSeconds(-1 * (extro5ths * 5) / 100)
        End If
      Catch ex As Exception
        ReportError("reading the EXTRO value", ex, True)
      End Try

      ' Drops HEAD itself, then sets the next nine characters aside.
      p = p.Substring(4)

      '09 len str ??005${01] len bin
      Dim markerNoisePattern As String = p.Substring(0, 9)
      p = p.Substring(9)

      'check if we find our cue points marker in the string
      If p.Contains(CUEPOINTS_MARKER) Then
        p = p.Substring(p.IndexOf(CUEPOINTS_MARKER) + CUEPOINTS_MARKER.Length)
        ' Three digits give the count; for example, "003" is 3 cue points.
        Dim num = p.Substring(0, 3)
        p = p.Substring(3)
        If p.Length > 6 Then
          Dim num7 = p.Substring(0, 6)
          Dim msg As String = String.Format("found {0} cue Points", num)
          Append(msg, DebugMode.ExtremeDebug, DebugIndent.None)

          ' Each pass skips six characters, then takes seven: four for the type and three for the
          ' time. For example, "0003021" gives RefrainStart at 1 second. If the text runs short,
          ' Substring throws and the outer handler rethrows.
          For i As Double = 0 To Val(num) - 1
            p = p.Substring(6)
            Dim cuePN As String = p.Substring(0, 7) ' 01 mm sss CD
            Dim cueType As String = cuePN.Substring(0, 4)
            Dim cueTime As String = cuePN.Substring(4)
            myInfo.CuePoints.Add(New CuePoint(Val(cueType), Val(cueTime)))
            p = p.Substring(7) 'len
          Next
        End If
      End If
      ' Info is set only after every step has passed.
      _Info = myInfo
      Return True
    Catch ex As Exception
      ' Logged and rethrown, and Info stays Nothing.
      AppendException2(ex)
      Throw
    Finally
      ExitMethod2(DebugMode.ExtremeDebug, "", "ReadFromFile", "D:\Developer\Repos\MyriadPlayout6\MyriadMediaEngineCore6\MediaItems\RadioHostFileReader.vb", 203)
    End Try
  End Function

  '-------------------------
  ' Extensions...
  '-------------------------
  Friend Shared Iterator Function PatternAt(ByVal source As Byte(), ByVal pattern As Byte()) As IEnumerable(Of Integer)
    ' Yields every index where the pattern starts, overlapping matches included. Near the end,
    ' Take returns fewer bytes, so no match is reported there.
    For i As Integer = 0 To source.Length - 1
      If Not source.Skip(i).Take(pattern.Length).SequenceEqual(pattern) Then
        Continue For
      End If
      Yield i
    Next
  End Function
End Class
