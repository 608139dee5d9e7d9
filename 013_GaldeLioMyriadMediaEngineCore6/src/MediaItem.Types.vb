Option Explicit On
Option Infer Off
Option Strict On

Imports System.ComponentModel

Imports GaldeLio.Common6
Imports GaldeLio.Common6.SharedMethods
Imports GaldeLio.Core6
Imports GaldeLio.Common6.DebugFunctions
Imports GaldeLio.Common6.ItemAttributes
Imports GaldeLio.Common6.WriteMediaXml
Imports SRM = GaldeLio.Localisation.SharedResources.Messages
Imports GaldeLio.Multimedia6
Imports GaldeLio.MyriadCore6
Imports TagLib.Riff
Imports GaldeLio.SmoothStream6
Imports System.Net.Mime.MediaTypeNames
Imports GaldeLio.Core6.ItemTracking
Imports GaldeLio.MyriadCore6.SharedMethods

Partial Public Class MediaItem
    Implements INotifyPropertyChanged

#Region " Types "

    ''' <summary>
    ''' The sign gives the side of the bound item, and zero means unbound.
    ''' </summary>
    Public Enum BoundItemPositionEnum As Integer
        Before = -1
        None = 0
        After = 1
        ' Other names the callers give these positions.
        NotBound = None
        NotSet = None
        AtEnd = After
    End Enum

    Public Delegate Sub CopyrightPropertyChangedEventHandler(sender As Object, e As PropertyChangedEventArgs)

    ''' <summary>
    ''' The two reserved values share bit 256 (257 = 256 Or 1, 258 = 256 Or 2), so a test on
    ''' ReservedForImport must compare both bits, not 256 alone.
    ''' </summary>
    <Flags>
    Public Enum ItemStatusFlags As Integer
        Normal = 0
        <Description("Reserved for Import")>
        ReservedForImport = 257
        <Description("Reserved for Recording")>
        ReservedForRecording = 258
        ''' <summary>
        ''' Deleted uses its own bit and can be combined with either reserved value.
        ''' </summary>
        Deleted = 32768
        ''' <summary>
        ''' Other names the callers give the values above: no flag, the reserved bit a program
        ''' sets, the two reservations, and the deleted bit (which a missing item also reports).
        ''' </summary>
        None = Normal
        NotKnown = Normal
        ProgramReserved = 256
        ImportInProgress = ReservedForImport
        Importing = ReservedForImport
        Offline_Record = ReservedForRecording
        DeletedOrNotProvisioned = Deleted
        ''' <summary>Flags the callers set beside a reservation, each its own bit.</summary>
        IsInvalid = 1024
        NeedAttributes = 2048
        MoveCopyInProgress = 4096
        ACTION_GENERATE_METADATA = 8192
        ForcePurge = 16384
        SuppressDeleteErrorMessage = 65536
    End Enum

    Public Delegate Sub LoopsPropertyChangedEventHandler(sender As Object, e As System.Collections.Specialized.NotifyCollectionChangedEventArgs)

    Public Delegate Sub MediaTimingPropertyChangedEventEventHandler(sender As MediaTiming, e As PropertyChangedEventArgs)

    Public Delegate Sub NotesPropertyChangedEventHandler(sender As Object, e As System.Collections.Specialized.NotifyCollectionChangedEventArgs)

    ''' <summary>
    ''' Values increase with the amount of metadata read.
    ''' </summary>
    Public Enum ReadFromFileResultEnum As Integer
        Failed = 0
        BasicOnly = 1
        SimpleMetadata = 8
        AdvancedMetadata = 16
        ''' <summary>
        ''' Other names the callers give the levels: a cart chunk gives the full item, the import
        ''' reads defaults (simple) or a whole media item (advanced); an ingest category alone
        ''' sits between basic and simple.
        ''' </summary>
        FullFromCartChunk = AdvancedMetadata
        DefaultReadInfo = SimpleMetadata
        MediaItemReadInfo = AdvancedMetadata
        IngestCategoryReadOnly = 4
    End Enum

    ''' <summary>
    ''' Keys of CustomFields with a fixed use: 1 to 3 are the free custom fields, 4 the online
    ''' store reference and 5 the artist web link (as the legacy import fills them).
    ''' </summary>
    Public Enum CustomMdFieldTypeEnum As Integer
        ISRC = 6
    End Enum

#End Region

End Class
