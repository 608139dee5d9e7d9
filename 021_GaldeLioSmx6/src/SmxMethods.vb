Imports System.Runtime.InteropServices
Imports GaldeLio.Common6
Imports GaldeLio.Smx6.COM

''' <summary>
''' Helpers of the engine: releasing COM objects, property stores, and sample and time
''' arithmetic.
''' </summary>
Friend Module SmxMethods

  ''' <summary>
  ''' Releases every reference the runtime holds on a COM object and clears the variable. A
  ''' variable that is Nothing, or holds a managed object, is only cleared.
  ''' </summary>
  Public Sub FinalReleaseComObject(Of T)(ByRef comObject As T, name As String)
    Dim lObject As Object = comObject
    comObject = Nothing
    If lObject Is Nothing Then Return
    Try
      If Marshal.IsComObject(lObject) Then
        Marshal.FinalReleaseComObject(lObject)
      End If
    Catch ex As Exception
      ___BRDebug.Append2(DebugMode.Verbose, $"Releasing {name}: {ex.Message}")
    End Try
  End Sub

  ''' <summary>
  ''' Sets one property of a property store to a 32-bit value of the given variant type.
  ''' </summary>
  Public Sub AddProperty(store As IPropertyStore, formatId As Guid, propertyId As Integer, type As VarEnum, value As Integer)
    Dim lKey As New PropertyKey(formatId, propertyId)
    Dim lValue As New PropVariant With {.vt = CShort(type), .intVal = value}
    store.SetValue(lKey, lValue)
  End Sub

  ''' <summary>
  ''' Rounds a value down to a whole multiple of the alignment, e.g. 1005 aligned to 10 gives
  ''' 1000. An alignment of zero or less leaves the value as it is.
  ''' </summary>
  Public Function AlignDownLong(value As Long, alignment As Long) As Long
    If alignment <= 0 Then Return value
    Return value - (value Mod alignment)
  End Function

  Public Function ClampShort(value As Integer) As Short
    If value > Short.MaxValue Then Return Short.MaxValue
    If value < Short.MinValue Then Return Short.MinValue
    Return CShort(value)
  End Function

  ''' <summary>
  ''' The absolute value of a sample; Short.MinValue, which has no positive counterpart, gives
  ''' Short.MaxValue.
  ''' </summary>
  Public Function SafeAbs(value As Short) As Short
    If value = Short.MinValue Then Return Short.MaxValue
    Return Math.Abs(value)
  End Function

  Public Function IsTimeNear(time1 As TimeSpan, time2 As TimeSpan, nearness As TimeSpan) As Boolean
    Return (time1 - time2).Duration <= nearness
  End Function

  ''' <summary>
  ''' The number of whole frames in a span of 100-ns ticks at the given sample rate, e.g. 10 ms
  ''' at 44,100 Hz gives 441. A frame holds one sample of every channel, whatever the block
  ''' align.
  ''' </summary>
  Public Function TicksToFrames(ticks As Long, samplesPerSec As UInteger, blockAlign As UShort) As Long
    Return CLng(Math.Floor(ticks * CDbl(samplesPerSec) / SmxTypes.ONE_REFERENCE_TIME_IN_SECS))
  End Function

End Module
