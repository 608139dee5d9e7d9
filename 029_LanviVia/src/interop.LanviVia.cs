/*
 * Declares the managed bindings for a COM audio editor component and its companion objects. Each
 * interface marked with CoClass lets C# code write new on it and get an instance of the matching
 * class. Every member of the classes is an extern InternalCall method, so the runtime forwards
 * each call to the COM object instead of running managed code. DispId values tie members to the
 * component's dispatch numbering, and MarshalAs attributes fix how strings, variants and
 * interfaces cross the boundary. The editor class also exposes the events of its source interface
 * through the event interface it implements.
 */
namespace LanviVia
{
	using System;
	using System.Runtime.CompilerServices;
	using System.Runtime.InteropServices;
	
	
	/// <summary>
	/// Class AudioEditor2Class implements coclass AudioEditor2 which has the default interface AudioEditor2.
	/// </summary>
	[ComImport()]
	[Guid("0DF1DFF3-1CC4-40EA-8ED4-6CCC2B0ED970")]
	[CoClass(typeof(AudioEditor2Class))]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	public interface AudioEditor2 : IAudioEditor2
	{
	}
	
	/// <summary>
	/// Class AudioEditor2DeviceLineClass implements coclass AudioEditor2DeviceLine which has the default interface AudioEditor2DeviceLine.
	/// </summary>
	[ComImport()]
	[Guid("FF4A9B31-939C-4F11-94C2-7160DEB110FF")]
	[CoClass(typeof(AudioEditor2DeviceLineClass))]
	[TypeLibType(TypeLibTypeFlags.FCanCreate | TypeLibTypeFlags.FHidden)]
	public interface AudioEditor2DeviceLine : IAudioEditor2DeviceLine
	{
	}
	
	/// <summary>
	/// Class AudioEditor2FileFormatClass implements coclass AudioEditor2FileFormat which has the default interface AudioEditor2FileFormat.
	/// </summary>
	[ComImport()]
	[Guid("86C1C8A6-A095-4106-B0F9-BD8B67705FFE")]
	[CoClass(typeof(AudioEditor2FileFormatClass))]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	public interface AudioEditor2FileFormat : IAudioEditor2FileFormat
	{
	}
	
	/// <summary>
	/// Class AudioEditor2FileInfoClass implements coclass AudioEditor2FileInfo which has the default interface AudioEditor2FileInfo.
	/// </summary>
	[ComImport()]
	[Guid("A39E1025-A7D5-4A42-B17C-4E358433B3FE")]
	[CoClass(typeof(AudioEditor2FileInfoClass))]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	public interface AudioEditor2FileInfo : IAudioEditor2FileInfo
	{
	}
	
	/// <summary>
	/// Class AudioEditor2LameEncClass implements coclass AudioEditor2LameEnc which has the default interface AudioEditor2LameEnc.
	/// </summary>
	[ComImport()]
	[Guid("25FE8767-2462-4A4C-8FB8-C50128210777")]
	[CoClass(typeof(AudioEditor2LameEncClass))]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	public interface AudioEditor2LameEnc : IAudioEditor2LameEnc
	{
	}
	
	/// <summary>
	/// Class AudioEditor2MarkersClass implements coclass AudioEditor2Markers which has the default interface AudioEditor2Markers.
	/// </summary>
	[ComImport()]
	[Guid("00137744-048B-492E-8A6B-372B22EE45A5")]
	[CoClass(typeof(AudioEditor2MarkersClass))]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	public interface AudioEditor2Markers : IAudioEditor2Markers
	{
	}
	
	/// <summary>
	/// Class AudioEditor2PositionClass implements coclass AudioEditor2Position which has the default interface AudioEditor2Position.
	/// </summary>
	[ComImport()]
	[Guid("ED1CE968-9A9C-41EB-839A-3C80959C2A33")]
	[CoClass(typeof(AudioEditor2PositionClass))]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	public interface AudioEditor2Position : IAudioEditor2Position
	{
	}
	
	/// <summary>
	/// Class AudioEditor2ScaleClass implements coclass AudioEditor2Scale which has the default interface AudioEditor2Scale.
	/// </summary>
	[ComImport()]
	[Guid("47AAFCDA-93C3-46AE-9B14-DDD85E6A9539")]
	[CoClass(typeof(AudioEditor2ScaleClass))]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	public interface AudioEditor2Scale : IAudioEditor2Scale
	{
	}
	
	/// <summary>
	/// Coclass AudioEditor2, the audio editor itself.
	/// </summary>
	[ComImport()]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[ComSourceInterfaces("LanviVia._IAudioEditor2Events\0\0")]
	[Guid("0DF1DFF3-1CC4-40EA-8ED4-6CCC2B0ED970")]
	[ClassInterface(ClassInterfaceType.None)]
	public partial class AudioEditor2Class : IAudioEditor2, AudioEditor2, _IAudioEditor2Events_Event
	{
		/// <summary>
		/// The file name is marshaled as a BSTR. FormatType falls back to DEFAULT when omitted. As
		/// a C# optional parameter, that default is copied into each caller at compile time, so
		/// changing it here only affects callers that are rebuilt.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1)]
		public virtual extern void Open([In] [MarshalAs(UnmanagedType.BStr)] string fileName, [In] FormatTypeConstants FormatType = FormatTypeConstants.DEFAULT);
		
		/// <summary>
		/// Unlike ConvertSampleType, neither argument has a default, so every caller must choose
		/// both a FrequencyConstants and a ChannelsConstants value.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(2)]
		public virtual extern void New([In] FrequencyConstants Frequency, [In] ChannelsConstants nChannels);
		
		/// <summary>
		/// Selected is passed straight through as a bool. The file name goes across as a BSTR, and
		/// the format defaults to DEFAULT, the same as Open.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(3)]
		public virtual extern void Save([In] [MarshalAs(UnmanagedType.BStr)] string fileName, [In] bool Selected, [In] FormatTypeConstants FormatType = FormatTypeConstants.DEFAULT);
		
		/// <summary>
		/// Nothing runs on the managed side. A failure HRESULT returned by the component is turned
		/// into a .NET exception by the interop layer, and the same holds for every method here.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(4)]
		public virtual extern void Close();
		
		/// <summary>
		/// Calling Play() with no argument sends NORMALPLAY.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(10)]
		public virtual extern void Play([In] PlayTypeConstants PlayType = PlayTypeConstants.NORMALPLAY);
		
		/// <summary>
		/// Calling Record() with no argument sends RECORD_MIX.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(11)]
		public virtual extern void Record([In] RecordTypeConstants RecordType = RecordTypeConstants.RECORD_MIX);
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(12)]
		public virtual extern void Stop();
		
		/// <summary>
		/// Pause takes no arguments. Continue below is its separate dispatch member, not an
		/// overload.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(13)]
		public virtual extern void Pause();
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(14)]
		public virtual extern void Continue();
		
		/// <summary>
		/// The returned System.Array is built by the interop layer from the SAFEARRAY the component
		/// hands back. Its element type and rank are decided by the component, so callers should
		/// check them before casting.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(15)]
		public virtual extern Array GetAudioArray([In] int nSamples);
		
		/// <summary>
		/// Because the array is passed by ref, it is marshaled as a SAFEARRAY in both directions.
		/// On return, the caller's variable may refer to a different array than the one passed in.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(16)]
		public virtual extern void PutAudioArray(ref Array Array);
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(20)]
		public virtual extern void ZoomIn();
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(21)]
		public virtual extern void ZoomOut();
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(22)]
		public virtual extern void ZoomFull();
		
		/// <summary>
		/// Start and End are forwarded as given, with no range check on the managed side.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(23)]
		public virtual extern void Zoom([In] int Start, [In] int End);
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(24)]
		public virtual extern void Refresh();
		
		/// <summary>
		/// ZoomVertical() with no argument passes 100.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(25)]
		public virtual extern void ZoomVertical([In] int Procent = 100);
		
		/// <summary>
		/// The target path is marshaled as a BSTR like the other file names in this class.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(26)]
		public virtual extern void SaveWaveImage([In] [MarshalAs(UnmanagedType.BStr)] string fileBMP);
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(30)]
		public virtual extern void Undo();
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(31)]
		public virtual extern void Redo();
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(40)]
		public virtual extern void Copy();
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(41)]
		public virtual extern void Cut();
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(42)]
		public virtual extern void Paste();
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(43)]
		public virtual extern void PasteFromFile([In] [MarshalAs(UnmanagedType.BStr)] string fileName);
		
		/// <summary>
		/// Both gains are required floats passed through unchanged. Mix(1.0f, 0.5f), for example,
		/// sends exactly those two values.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(44)]
		public virtual extern void Mix([In] float AmplifySelect, [In] float AmplifyPaste);
		
		/// <summary>
		/// The argument order differs from Mix: the paste file name sits between the two gains, so
		/// positional calls must put the string second.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(45)]
		public virtual extern void MixFromFile([In] float AmplifySelect, [In] [MarshalAs(UnmanagedType.BStr)] string fileNamePaste, [In] float AmplifyPaste);
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(46)]
		public virtual extern void PasteFromClipboard();
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(47)]
		public virtual extern void CopyToClipboard();
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(48)]
		public virtual extern void DeleteSelect();
		
		/// <summary>
		/// Calling this with no arguments sends FQ_44_KHZ and STEREO, whereas New has no defaults
		/// for the same two enum types.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(110)]
		public virtual extern void ConvertSampleType([In] FrequencyConstants Frequency = FrequencyConstants.FQ_44_KHZ, [In] ChannelsConstants Channels = ChannelsConstants.STEREO);
		
		/// <summary>
		/// Neither this nor EndOperations takes arguments or returns a value.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(130)]
		public virtual extern void BeginOperations();
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(131)]
		public virtual extern void EndOperations();
		
		/// <summary>
		/// Both the user and password strings are converted to BSTRs before the call.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(500)]
		public virtual extern void Register([In] [MarshalAs(UnmanagedType.BStr)] string bstrUser, [In] [MarshalAs(UnmanagedType.BStr)] string bstrPassword);
	}
	
	/// <summary>
	/// Coclass AudioEditor2DeviceLine.
	/// </summary>
	[ComImport()]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[Guid("FF4A9B31-939C-4F11-94C2-7160DEB110FF")]
	[ClassInterface(ClassInterfaceType.None)]
	public partial class AudioEditor2DeviceLineClass : IAudioEditor2DeviceLine, AudioEditor2DeviceLine
	{
		/// <summary>
		/// The get_ prefix, SpecialName and DispId 8, shared with set_AdvancedValue, make this pair
		/// the accessors of one indexed property. The value comes back as a VARIANT unpacked into
		/// object, so its runtime type depends on what the component returns for that index.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(8)]
		[return: MarshalAs(UnmanagedType.Struct)]
		public virtual extern object get_AdvancedValue([In] short index);
		
		/// <summary>
		/// pVal is marshaled as a VARIANT, so a boxed int, string or other value becomes the
		/// VARIANT type matching its runtime type.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(8)]
		public virtual extern void set_AdvancedValue([In] short index, [In] [MarshalAs(UnmanagedType.Struct)] object pVal);
	}
	
	/// <summary>
	/// Coclass AudioEditor2FileFormat.
	/// </summary>
	[ComImport()]
	[ClassInterface(ClassInterfaceType.None)]
	[Guid("86C1C8A6-A095-4106-B0F9-BD8B67705FFE")]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	public partial class AudioEditor2FileFormatClass : IAudioEditor2FileFormat, AudioEditor2FileFormat
	{
		/// <summary>
		/// This is the only format setter in this class that returns a result; all the other
		/// SetFormat members return nothing.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1)]
		public virtual extern bool SetFormatFromMenu();
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(2)]
		public virtual extern void SetFormatLikeSample([In] [MarshalAs(UnmanagedType.BStr)] string fileName);
		
		/// <summary>
		/// With no arguments this sends FQ_8_KHZ, MONO and BPS_16_BIT. SetFormatRAW() with no
		/// arguments sends FQ_44_KHZ and STEREO instead, so the two produce different rates and
		/// channel counts.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(3)]
		public virtual extern void SetFormatPCM([In] FrequencyConstants Frequency = FrequencyConstants.FQ_8_KHZ, [In] ChannelsConstants nChannels = ChannelsConstants.MONO, [In] BitsPerSampleConstants BitsPerSample = BitsPerSampleConstants.BPS_16_BIT);
		
		/// <summary>
		/// TypeCompress comes first and defaults to PCM, which shifts the frequency, channel and
		/// bit arguments one position to the right compared with SetFormatPCM.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(4)]
		public virtual extern void SetFormatRAW([In] RawTypeCompressConstants TypeCompress = RawTypeCompressConstants.PCM, [In] FrequencyConstants Frequency = FrequencyConstants.FQ_44_KHZ, [In] ChannelsConstants nChannels = ChannelsConstants.STEREO, [In] BitsPerSampleConstants BitsPerSample = BitsPerSampleConstants.BPS_16_BIT);
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(5)]
		public virtual extern void SetFormatALAW([In] FrequencyConstants Frequency = FrequencyConstants.FQ_8_KHZ, [In] ChannelsConstants nChannels = ChannelsConstants.MONO);
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(6)]
		public virtual extern void SetFormatULAW([In] FrequencyConstants Frequency = FrequencyConstants.FQ_8_KHZ, [In] ChannelsConstants nChannels = ChannelsConstants.MONO);
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(7)]
		public virtual extern void SetFormatADPCM([In] FrequencyConstants Frequency = FrequencyConstants.FQ_44_KHZ, [In] ChannelsConstants nChannels = ChannelsConstants.STEREO);
		
		/// <summary>
		/// Only a frequency is accepted here, defaulting to FQ_8_KHZ.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(8)]
		public virtual extern void SetFormatGSM([In] FrequencyConstants Frequency = FrequencyConstants.FQ_8_KHZ);
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(9)]
		public virtual extern void SetFormatVOX([In] FrequencyConstants Frequency = FrequencyConstants.FQ_8_KHZ);
		
		/// <summary>
		/// There are no parameters, so nothing about rate or channels is passed from the managed
		/// side.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(10)]
		public virtual extern void SetFormatDSP();
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(11)]
		public virtual extern void SetFormatMP2([In] FrequencyConstants Frequency = FrequencyConstants.FQ_44_KHZ, [In] BitrateConstants Bitrate = BitrateConstants.BR_128_KBPS, [In] ChannelsConstants nChannels = ChannelsConstants.STEREO);
		
		/// <summary>
		/// The order is Frequency, Bitrate, nChannels, which differs from SetFormatPCM's Frequency,
		/// nChannels, BitsPerSample. Positional calls must follow each method's own order.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(12)]
		public virtual extern void SetFormatMP3([In] FrequencyConstants Frequency = FrequencyConstants.FQ_44_KHZ, [In] BitrateConstants Bitrate = BitrateConstants.BR_128_KBPS, [In] ChannelsConstants nChannels = ChannelsConstants.STEREO);
		
		/// <summary>
		/// The encoder object is passed as a COM interface pointer. An instance made with new
		/// AudioEditor2LameEnc() and set up through its SetParams methods can be handed over here.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(13)]
		public virtual extern void SetFormatMP3Ex([In] [MarshalAs(UnmanagedType.Interface)] AudioEditor2LameEnc LameFormat);
		
		/// <summary>
		/// MinBitrate and MaxBitrate default to BR_NONE, and Quality to the declared -1.
		/// IsFormatOggVorbisAvailable takes the same frequency, channel and bitrate arguments in
		/// the same order, but no Quality.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(14)]
		public virtual extern void SetFormatOggVorbis([In] FrequencyConstants Frequency = FrequencyConstants.FQ_44_KHZ, [In] ChannelsConstants nChannels = ChannelsConstants.STEREO, [In] BitrateConstants NominalBitrate = BitrateConstants.BR_128_KBPS, [In] BitrateConstants MinBitrate = BitrateConstants.BR_NONE, [In] BitrateConstants MaxBitrate = BitrateConstants.BR_NONE, [In] short Quality = -1);
		
		/// <summary>
		/// Profile is a plain int rather than an enum, so the compiler does not limit which values
		/// can be passed.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(15)]
		public virtual extern void SetFormatWMA([In] int Profile = 39);
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(16)]
		public virtual extern void SetFormatG721([In] FrequencyConstants Frequency = FrequencyConstants.FQ_8_KHZ);
		
		/// <summary>
		/// BitsPerSample defaults to BPS_3_BIT here, while SetFormatG726 below defaults to
		/// BPS_4_BIT.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(17)]
		public virtual extern void SetFormatG723([In] FrequencyConstants Frequency = FrequencyConstants.FQ_8_KHZ, [In] BitsPerSampleConstants BitsPerSample = BitsPerSampleConstants.BPS_3_BIT);
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(18)]
		public virtual extern void SetFormatG726([In] FrequencyConstants Frequency = FrequencyConstants.FQ_8_KHZ, [In] BitsPerSampleConstants BitsPerSample = BitsPerSampleConstants.BPS_4_BIT);
		
		/// <summary>
		/// Takes the same three values in the same order as SetFormatMP2 and SetFormatMP3, but none
		/// is optional.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(30)]
		public virtual extern bool IsFormatMpegAvailable([In] FrequencyConstants Frequency, [In] BitrateConstants Bitrate, [In] ChannelsConstants Channels);
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(31)]
		public virtual extern bool IsFormatOggVorbisAvailable([In] FrequencyConstants Frequency, [In] ChannelsConstants nChannels, [In] BitrateConstants NominalBitrate, [In] BitrateConstants MinBitrate = BitrateConstants.BR_NONE, [In] BitrateConstants MaxBitrate = BitrateConstants.BR_NONE);
	}
	
	/// <summary>
	/// Coclass AudioEditor2FileInfo.
	/// </summary>
	[ComImport()]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[Guid("A39E1025-A7D5-4A42-B17C-4E358433B3FE")]
	[ClassInterface(ClassInterfaceType.None)]
	public partial class AudioEditor2FileInfoClass : IAudioEditor2FileInfo, AudioEditor2FileInfo
	{
		/// <summary>
		/// The returned BSTR is converted to a managed string by the interop layer.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public virtual extern string GenreToString([In] short nGenre);
	}
	
	/// <summary>
	/// Coclass AudioEditor2LameEnc.
	/// </summary>
	[ComImport()]
	[Guid("25FE8767-2462-4A4C-8FB8-C50128210777")]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[ClassInterface(ClassInterfaceType.None)]
	public partial class AudioEditor2LameEncClass : IAudioEditor2LameEnc, AudioEditor2LameEnc
	{
		/// <summary>
		/// The whole command line is passed as a single BSTR, and any parsing of it happens in the
		/// component.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1)]
		public virtual extern void SetParamsFromCommandLine([In] [MarshalAs(UnmanagedType.BStr)] string CommandLine);
		
		/// <summary>
		/// Preset is a short and defaults to 0 when omitted. SetParamsFromAltPreset below has the
		/// same signature and default.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(2)]
		public virtual extern void SetParamsFromPreset([In] short Preset = 0);
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(3)]
		public virtual extern void SetParamsFromAltPreset([In] short Preset = 0);
	}
	
	/// <summary>
	/// Coclass AudioEditor2Markers.
	/// </summary>
	[ComImport()]
	[Guid("00137744-048B-492E-8A6B-372B22EE45A5")]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[ClassInterface(ClassInterfaceType.None)]
	public partial class AudioEditor2MarkersClass : IAudioEditor2Markers, AudioEditor2Markers
	{
		/// <summary>
		/// Position, Length and Label are required, while Note may be omitted. Both strings are
		/// marshaled as BSTRs.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1)]
		public virtual extern void Insert([In] int Position, [In] int Length, [In] [MarshalAs(UnmanagedType.BStr)] string Label, [In] [MarshalAs(UnmanagedType.BStr)] string Note = "");
		
		/// <summary>
		/// The call takes no argument that identifies a marker.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(2)]
		public virtual extern void Delete();
	}
	
	/// <summary>
	/// Coclass AudioEditor2Position.
	/// </summary>
	[ComImport()]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[ClassInterface(ClassInterfaceType.None)]
	[Guid("ED1CE968-9A9C-41EB-839A-3C80959C2A33")]
	public partial class AudioEditor2PositionClass : IAudioEditor2Position, AudioEditor2Position
	{
		/// <summary>
		/// Both the argument and the result are 32-bit ints, and no overflow check is made on the
		/// managed side.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1)]
		public virtual extern int SecToSamples([In] int Millisec);
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(2)]
		public virtual extern int SamplesToSec([In] int Samples);
		
		/// <summary>
		/// The marker number is forwarded as an int with no bounds check here.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(3)]
		public virtual extern void GoToMarker([In] int Num);
	}
	
	/// <summary>
	/// Coclass AudioEditor2Scale.
	/// </summary>
	[ComImport()]
	[ClassInterface(ClassInterfaceType.None)]
	[Guid("47AAFCDA-93C3-46AE-9B14-DDD85E6A9539")]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	public partial class AudioEditor2ScaleClass : IAudioEditor2Scale, AudioEditor2Scale
	{
		/// <summary>
		/// The let_ prefix marks a by-value property put, as opposed to set_, which is used for a
		/// by-reference put. The font is passed as an stdole IFontDisp interface pointer.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[SpecialName]
		[DispId(1)]
		public virtual extern void let_Font([In] [MarshalAs(UnmanagedType.Interface)] [ComAliasName("stdole.IFontDisp")] stdole.IFontDisp pVal);
	}
}
