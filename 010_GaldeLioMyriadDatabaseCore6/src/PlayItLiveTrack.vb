' Carries one track's data as plain settable properties with no logic of their own. It pairs
' Myriad media identifiers with track metadata, timing cues, loudness values, and validity and
' dayparting settings. The debugger shows each instance as its title and artist.
Imports GaldeLio.MyriadCore6

<DebuggerDisplay("{Title} / {Artist}")>
Public Class PlayItLiveTrack
    Public Property MyriadItemType As MediaItemTypes
    Public Property MyriadMediaId As Integer
    Public Property GUID As String
    Public Property Type As String
    Public Property SerialisationVersion As Integer
    Public Property Title As String
    Public Property Artist As String
    Public Property Path As String
    ''' <summary>
    ''' Nullable, so a missing early-out stays Nothing, whereas plain Double cues such as MixOut and
    ''' CutIn read as 0 when unset.
    ''' </summary>
    Public Property EarlyOut As Double?
    Public Property Duration As Double
    Public Property OutCue As String
    Public Property MixOut As Double
    ''' <summary>
    ''' The class never creates this list, so Genres, Tags and DaypartingInfo stay Nothing until a
    ''' caller assigns them.
    ''' </summary>
    Public Property Genres As List(Of String)
    Public Property Year As Integer?
    Public Property CutIn As Double
    Public Property Disabled As Boolean
    Public Property Added As Date
    Public Property Tags As List(Of String)
    Public Property Comments As String
    Public Property Album As String
    Public Property NoFade As Boolean
    Public Property Sweeper As Boolean
    Public Property FileSize As Long
    Public Property FileLastModified As Date
    Public Property ISRC As String
    Public Property RecordLabel As String
    Public Property HookStart As Double?
    Public Property HookEnd As Double?
    Public Property RmsDb As Double?
    Public Property Expires As Date?
    Public Property ValidFrom As Date?
    Public Property TrackId As String
    Public Property GainDb As Double?
    Public Property GainSetManually As Boolean
    Public Property LoudnessTargetLufs As Double?
    Public Property DaypartingEnabled As Boolean
    Public Property DaypartingInfo As Dictionary(Of Integer, BitArray)
    Public Property TempoAdjustPercentage As Double?

End Class
