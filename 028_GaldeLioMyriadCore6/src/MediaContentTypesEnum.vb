Imports System.ComponentModel

''' <summary>
''' Not a Flags enum, and there is no member for 0, so a default value has no name. Values are
''' grouped by hex range: &amp;H1xxx streams and line in, &amp;H20xx media lists, &amp;H21xx
''' split groups. Compare by equality: AudioStream And AudioFile is nonzero.
''' </summary>
Public Enum MediaContentTypesEnum
    ''' <summary>
    ''' AudioFile and VideoFile are 1 and 2, and the stream members reuse these as their low digit:
    ''' AudioStream &amp;H1001 ends in 1 and VideoStream &amp;H1002 ends in 2.
    ''' </summary>
    <Description("Audio file")> AudioFile = &H1&
    <Description("Video file")> VideoFile = &H2&

    ''' <summary>
    ''' &amp;H101 is 257, below the &amp;H1000 stream range. Its low byte is 1, like AudioFile's,
    ''' but under equality it never matches AudioFile.
    ''' </summary>
    <Description("External audio file")> ExternalAudioFile = &H101&

    <Description("Audio stream")> AudioStream = &H1001&
    <Description("Video stream")> VideoStream = &H1002&

    ''' <summary>
    ''' &amp;H1501 is 5377, inside the &amp;H1xxx range with the streams. A range test such as value
    ''' &gt;= &amp;H1000 And value &lt; &amp;H2000 takes it along with AudioStream and VideoStream.
    ''' </summary>
    <Description("Audio Line in")> AudioLineIn = &H1501&

#Region "Media lists"

    ''' <summary>
    ''' &amp;H2008 = 8200.
    ''' </summary>
    <Description("Per Station item")> MediaListPerStation = &H2008&

    ''' <summary>
    ''' &amp;H2010, &amp;H2020 and &amp;H2040 are 8208, 8224 and 8256, each one bit above
    ''' &amp;H2000. No member exists for their Or, so a combined list value has no name and ToString
    ''' prints its number.
    ''' </summary>
    <Description("Media list")> MediaListAll = &H2010&
    <Description("Rotating item")> MediaListRotate = &H2020&
    <Description("Random item")> MediaListRandom = &H2040&


#End Region '----------------------------------------------------------------------------

#Region "Split Groups"

    ''' <summary>
    ''' &amp;H2110 = 8464.
    ''' </summary>
    <Description("Split playout group")> SplitGroup = &H2110&
    ''' <summary>
    ''' &amp;H2120 is 8480. NetworkSplitGroup And MediaListRotate gives &amp;H2020, which is
    ''' nonzero, so a bit test would mistake a network split group for a rotating list.
    ''' </summary>
    <Description("Network Split playout group")> NetworkSplitGroup = &H2120&

#End Region '-----------------------------------------------------------------------------------------------


    ''' <summary>
    ''' Command is &amp;H8000 = 32768.
    ''' </summary>
    Command = &H8000&      ' 1000 0000 0000 0000

    ' Members the callers use, numbered on from the ones above.
    AirTimeStreams = 32769
    ''' <summary>
    ''' AllMediaTypes is the single value 32770 (&amp;H8002), not an Or of the members, so equality
    ''' with it matches only itself.
    ''' </summary>
    AllMediaTypes = 32770
    AnalogLive = 32771
    AnyTempo = 32772
    AtomicCollectionAsset = 32773
    ''' <summary>
    ''' Audio (32774), AudioFile (1), MCTAudio (32863), MediaContentType_Audio (32868) and _Audio
    ''' (32939) are five distinct values, so a check for one does not match the others.
    ''' </summary>
    Audio = 32774
    AudioAndVideo = 32775
    AudioAsVideo = 32776
    AudioBed = 32777
    ''' <summary>
    ''' Every value from 32769 up carries the &amp;H8000 bit: AudioLive is 32778 (&amp;H800A), and
    ''' AudioLive And Command gives &amp;H8000. Only equality tells these members apart from
    ''' Command.
    ''' </summary>
    AudioLive = 32778
    AudioMultiSelect = 32779
    AudioOnly = 32780
    AudioPromo = 32781
    AudioSegment = 32782
    AudioStreamedContent = 32783
    AudioSweeper = 32784
    AudioWebStream = 32785
    Audio_ExtendedStream = 32786
    Audio_Intermediate = 32787
    Audio_PlaylistRef = 32788
    Audio_Vbr = 32789
    Audio_Wav = 32790
    Bed = 32791
    Block_Jingle_Audio = 32792
    CAProd = 32793
    CanMoveFiles = 32794
    Category = 32795
    Clock = 32796
    CloudLibraries = 32797
    Collection = 32798
    CollectionRandom = 32799
    CollectionSequential = 32800
    ''' <summary>
    ''' CommandExecute is an alias holding Command's 32768, so ToString on that value may give
    ''' either name. The slot between CollectionSequential and ConfigData, 32801, is left unused.
    ''' </summary>
    CommandExecute = Command
    ConfigData = 32802
    ContentIsFile = 32803
    ContentMusic = 32804
    ContentSound = 32805
    ContentSoundEffect = 32806
    ContentTypeAudio = 32807
    ContentTypeSGL = 32808
    Csv = 32809
    DigitalAudio = 32810
    DigitalAudioInFolder = 32811
    DirectFileDistributed = 32812
    Directory = 32813
    DownTempo = 32814
    EmptyItem = 32815
    EventPlaceholder = 32816
    Executable = 32817
    ExternalActionPlaylist = 32818
    ExternalAudioReference = 32819
    ExternalAudioWithCustomXFade = 32820
    ExternalLink = 32821
    FadeToItem = 32822
    FadeToItemMuteParts = 32823
    FileContent = 32824
    GroupContainer = 32825
    GroupVisual = 32826
    HTMLText = 32827
    HookedIntroExtroContent = 32828
    IDPlayoutContent = 32829
    Ident = 32830
    IdentBumperContent = 32831
    IdentHookBumperContent = 32832
    Image = 32833
    ImageSequence = 32834
    ImageWithAudioRetrieved = 32835
    ImageWithAudioStored = 32836
    Ingest = 32837
    InternetLiveStream = 32838
    InternetOnDemand = 32839
    Intro = 32840
    IntroExtroContent = 32841
    IsPerStationMediaItem = 32842
    IsVt = 32843
    JSON = 32844
    Jingle = 32845
    JingleBed = 32846
    LegacyLiveTrack = 32847
    LegacyWave = 32848
    LinkedFile = 32849
    LinkedList = 32850
    LinkedStation = 32851
    List = 32852
    LiveContent = 32853
    LiveMixStreams = 32854
    LiveMixdown = 32855
    LiveTalkback = 32856
    LiveTrack = 32857
    LocalCopyFromServer = 32858
    LocalLibraries = 32859
    Locator = 32860
    LogLinked = 32861
    Lyric = 32862
    MCTAudio = 32863
    MCTAudioStream = 32864
    Main = 32865
    MasterControl = 32866
    Media = 32867
    MediaContentType_Audio = 32868
    MediaContentType_MediaStream = 32869
    MediaGroup = 32870
    MixesList = 32871
    Mp4Video = 32872
    MultitrackPlayoutContent = 32873
    Music = 32874
    MusicServersStatic = 32875
    MuteParts = 32876
    MutePartsVideo = 32877
    Myriad = 32878
    News = 32879
    ''' <summary>
    ''' None sits in alphabetical order but takes 0, so 32880 between News and Normal is unused. A
    ''' newly declared variable of this type starts as None.
    ''' </summary>
    None = 0 ' no content type: the value of an item whose type is not set
    Normal = 32881
    OtherMedia = 32882
    Playlist = 32883
    PlaylistAudio = 32884
    PlaylistSong = 32885
    PlayoutContent = 32886
    Pool = 32887
    PoolShuffled = 32888
    Primary = 32889
    Production = 32890
    RTFText = 32891
    Recording = 32892
    ReplayAudio = 32893
    ResponseContent = 32894
    RotatorRandom = 32895
    RotatorSequence = 32896
    RotatorSequenceNextAvailable = 32897
    RtmpVideo = 32898
    Script = 32899
    ScriptStream = 32900
    ScriptedCollectionAsset = 32901
    SelfDrive = 32902
    SeparatorNone = 32903
    Sequence = 32904
    SharedLibraryFile = 32905
    SmoothCommand = 32906
    SmoothStreams = 32907
    Song = 32908
    Sounds = 32909
    SourceMediaFile = 32910
    StationBreak = 32911
    SteadyTempo = 32912
    StopList = 32913
    StoredAudioPacket = 32914
    Stream = 32915
    StreamAudio = 32916
    StreamUrl = 32917
    Subsequence = 32918
    Sweep = 32919
    Sweeper = 32920
    Text = 32921
    Track = 32922
    UTF8Text = 32923
    Unassigned = 32924
    Undefined = 32925
    UndefinedMediaList = 32926
    UpTempo = 32927
    Url = 32928
    UserStream = 32929
    Video = 32930
    VideoAndAudio = 32931
    VideoCamera = 32932
    VideoWithTransparencyRetrieved = 32933
    VoiceTrack = 32934
    VoiceTrackingMultiStation = 32935
    WaveFile = 32936
    Wrapper = 32937
    XiphVorbis = 32938
    _Audio = 32939
    ''' <summary>
    ''' Social, Station and MusicProvider break the alphabetical order and carry on the count at
    ''' 32940 to 32942.
    ''' </summary>
    Social = 32940
    Station = 32941
    ''' <summary>
    ''' MusicProvider's 32942 is the highest value. Each value is written out, so a new member can
    ''' go anywhere in the list, but it needs an unused number such as 32943 to stay distinct.
    ''' </summary>
    MusicProvider = 32942
    ' The media editor's name for a playlist reference, whose related items come per station.
    RadioTestItem = Audio_PlaylistRef

End Enum
