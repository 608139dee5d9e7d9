' Holds shared constants for the audio streaming code: registry key paths, the default two-channel
' 44100 format, play buffer lengths and a volume step count. It also declares two native
' buffer-scanning routines from psAudio.dll and a helper that writes prefixed lines to the debug
' log.
Imports System.Runtime.InteropServices
Imports GaldeLio.Common6
Imports GaldeLio.Multimedia6

''' <summary>Module for SmoothStream6-specific functionality.</summary>
Module SmoothStreamFn

#Region "Constants"
  Friend Const APP_REG_SMOOTHSTREAM_KEY As String = "SOFTWARE\PrinoVik\SmoothStream"
  Friend Const APP_REG_SMOOTHSTREAM3_KEY As String = "SOFTWARE\PrinoVik\SmoothStream3"
  Friend Const APP_REG_SMOOTHSTREAM4_KEY As String = "SOFTWARE\PrinoVik\SmoothStream4"
  Friend Const DEFAULT_NUM_CHANNELS As AudioFormat.ChannelsEnum = CType(2, AudioFormat.ChannelsEnum)
  Friend Const DEFAULT_SAMPLERATE As AudioFormat.SamplerateEnum = CType(44100, AudioFormat.SamplerateEnum)

  Friend Const DEF_PLAY_BUFFER_LENGTH_MS As Integer = 250
  Friend Const DEF_PLAY_TOTALBUFFER_LENGTH_MS As Integer = 8000

  Private Const MAX_NUM_STREAMSPERPIPE As Short = 8
  Friend Const VOLUME_STEPPING As Short = 48 '' steps in granularity
#End Region '/Constants

  ''' <summary>
  ''' The buffer address is passed as an Int32, so the native routine can only receive buffers whose
  ''' address fits in 32 bits.
  ''' </summary>
  <DllImport("psAudio.dll", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True,
    EntryPoint:="AudioScanBufferForMaxLevel")>
  Public Function AudioScanBufferForMaxLevel(pBuffer As Int32, BufLen As Int32, Channels As Short, ByRef pMaxLeftLevel As Single, ByRef pMaxRightLevel As Single, volStep As Short) As Single
  End Function

  <DllImport("psAudio.dll", CharSet:=CharSet.Ansi, SetLastError:=True, ExactSpelling:=True,
    EntryPoint:="AudioScanBufferForSampleAboveThreshold")>
  Public Function AudioScanBufferForSampleAboveThreshold(pBuffer As Int32, BufLen As Int32, Channels As Short, TriggerLevel As Single, volStep As Short, getLastSample as Boolean) As Int32
  End Function

  ''' <summary>
  ''' Prefixes the message with "module(reference):" before passing it to BRDebug.Append. For
  ''' example, "Play", 3 and "started" give "Play(3):started". A reference of 0 drops the bracket
  ''' part, and if both module and reference are empty no colon is added.
  ''' </summary>
  Public Sub AppendToSsDebugFile(moduleReference As String, reference As Integer, info As String, debugMode As DebugMode, Optional LogFileIndent As DebugIndent = 0)
    ' When debugging is off the method returns before building any string, so calls cost little.
    If (BRDebug.DebugEnabled) Then
      Dim callingInfo As String = ""
      ' A VB string compared with > "" is true for any non-empty string, and Nothing compares as
      ' empty.
      If moduleReference > "" Then callingInfo &= moduleReference
      If (reference <> 0) Then callingInfo &= "(" & reference & ")"
      If callingInfo > "" Then callingInfo &= ":"
      Dim line As String = callingInfo & info
      BRDebug.Append(line, debugMode, LogFileIndent)
    End If
  End Sub

End Module
