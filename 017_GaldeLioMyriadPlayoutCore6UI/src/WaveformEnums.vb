''' <summary>
''' Enumerations for the waveform audio editor: zoom modes, editor actions, transport states and
''' time-display parts. Several add aliases that share an earlier member's value, so converting a
''' value to text yields only one name.
''' </summary>
Public Enum SmoothEditZoomModeEnum

  ZoomIn
  ZoomOut
  ZoomSelectionStart
  ZoomSelection
  ZoomSelectionEnd
  ZoomEntire
  ' The selection itself, and the selection with room each side to resize it.
  Zoom
  Section

End Enum

''' <summary>
''' Members count up from 0 for SelectAll to 39 for RMSNormalise, and the aliases reuse those
''' values.
''' </summary>
Public Enum SmoothEditAudioEditorActionEnum

  SelectAll
  Undo
  Redo

  Cut
  Copy
  CopyToClipboard

  Paste
  MixPaste
  PasteFromClipboard

  InsertFile
  MixInsertFile

  InsertPad
  MixInsertPad

  InsertMedia
  MixInsertMedia

  Trim

  Delete
  Clear

  ExportSelectionToWav
  ExportSelectionToMediaItem
  ExportSelectionToPad

  Timestretch
  PitchShift

  DeleteSilence
  InsertSilence
  InsertWhiteNoise

  Vibrato
  Expand
  Delay
  Flanger
  Chorus
  Telephone

  Compress
  Reverse

  FadeIn
  FadeOut
  Amplify
  Normalise
  Duck
  RMSNormalise

  ' The media editor's names for the actions above.
  AudioUndo = Undo
  UndoAudioEditorAction = Undo
  AudioRedo = Redo
  RedoAudioEditorAction = Redo
  AudioCut = Cut
  AudioCopy = Copy
  AudioCopyToClip = CopyToClipboard
  CopySelectionToClipboard = CopyToClipboard
  AudioPaste = Paste
  AudioMixPaste = MixPaste
  AudioPasteFromClip = PasteFromClipboard
  SetDataFromClipboard = PasteFromClipboard
  InsertDataFromClipboard = PasteFromClipboard
  AudioInsertFile = InsertFile
  AudioInsertPad = InsertPad
  AudioInsertLibraryItem = InsertMedia
  AudioTrimToSelection = Trim
  AudioDeleteSelection = Delete
  AudioErase = Clear
  AudioInsertSilence = InsertSilence
  AudioInsertNoise = InsertWhiteNoise
  AudioExportSectionToFile = ExportSelectionToWav
  AudioExportSectionToNewLibraryItem = ExportSelectionToMediaItem
  AudioExportSectionToPad = ExportSelectionToPad

  ' The media editor's further actions, numbered on from the ones above.
  AudioInsertFileBefore = RMSNormalise + 1
  AudioInsertPadBefore
  AudioInsertLibraryItemBefore
  AudioCueToZero
  AudioCueToEnd
  UnselectAudio
  CreateCuePoints
  FindNextPeak
  FindPrevPeak
  SearchNextSilence
  SearchPrevSilence
  SearchNextCuePoint
  SearchPrevCuePoint
  SearchNextSmartCuePoint
  SearchPrevSmartCuePoint

End Enum

Public Enum SmoothEditTransportStatusEnum
  Stopped
  Playing
  Paused
  Recording
  Cued
  NoAudioDevice
  PlayingList
  PlayingMediaItem
  StatusRecording
  StopIt
End Enum

''' <summary>
''' Composites are sums of distinct bits, which equals Or. For example, HoursMinsSecs is 8+4+2 = 14.
''' </summary>
<Flags()> Public Enum TrimTimeParts

  ''' <summary>
  ''' Bit 4 keeps Milliseconds clear of Hundredths (bit 0), so HoursMinsSecsMilliseconds is 8+4+2+16
  ''' = 30.
  ''' </summary>
  Milliseconds = 1 << 4
  Hundredths = 1 << 0
  Secs = 1 << 1
  Mins = 1 << 2
  Hours = 1 << 3

  MinsSecs = Mins + Secs
  MinsSecsHundredths = Mins + Secs + Hundredths

  HoursMins = Hours + Mins
  HoursMinsSecs = Hours + Mins + Secs
  HoursMinsSecsHundredths = Hours + Mins + Secs + Hundredths
  HoursMinsSecsMilliseconds = Hours + Mins + Secs + Milliseconds

  ''' <summary>
  ''' Bit 12 lies above every field bit, so each L variant is its mask plus 4096. For example,
  ''' LHoursMinsSecs is 4110.
  ''' </summary>
  LeadingZeroes = 1 << 12

  LHundredths = Hundredths + LeadingZeroes
  LSecs = Secs + LeadingZeroes
  LMinsSecs = MinsSecs + LeadingZeroes
  LMinsSecsHundredths = MinsSecsHundredths + LeadingZeroes
  LHoursMins = HoursMins + LeadingZeroes
  LHoursMinsSecs = HoursMinsSecs + LeadingZeroes
  LHoursMinsSecsHundredths = HoursMinsSecsHundredths + LeadingZeroes
  LHoursMinsSecsMilliseconds = HoursMinsSecsMilliseconds + LeadingZeroes

End Enum
