// The rest of the LanviVia type library interop: the interfaces the coclasses of
// interop.LanviVia.cs implement, with the members their callers use, and those members on the
// coclasses. The registered library is not at hand, so the interface IIDs here are new ones.
namespace LanviVia
{
	using System;
	using System.Runtime.CompilerServices;
	using System.Runtime.InteropServices;
	
	/// <summary>
	/// Interface of the AudioEditor2 control.
	/// </summary>
	[ComImport()]
	[Guid("0E26850E-EE33-563B-97C7-15E52FA35390")]
	[TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
	public interface IAudioEditor2
	{
		[DispId(1)]
		void Open([In] [MarshalAs(UnmanagedType.BStr)] string fileName, [In] FormatTypeConstants FormatType = FormatTypeConstants.DEFAULT);
		
		[DispId(2)]
		void New([In] FrequencyConstants Frequency, [In] ChannelsConstants nChannels);
		
		[DispId(3)]
		void Save([In] [MarshalAs(UnmanagedType.BStr)] string fileName, [In] bool Selected, [In] FormatTypeConstants FormatType = FormatTypeConstants.DEFAULT);
		
		[DispId(4)]
		void Close();
		
		[DispId(10)]
		void Play([In] PlayTypeConstants PlayType = PlayTypeConstants.NORMALPLAY);
		
		[DispId(11)]
		void Record([In] RecordTypeConstants RecordType = RecordTypeConstants.RECORD_MIX);
		
		[DispId(12)]
		void Stop();
		
		[DispId(13)]
		void Pause();
		
		[DispId(14)]
		void Continue();
		
		[DispId(15)]
		Array GetAudioArray([In] int nSamples);
		
		[DispId(16)]
		void PutAudioArray(ref Array Array);
		
		[DispId(20)]
		void ZoomIn();
		
		[DispId(21)]
		void ZoomOut();
		
		[DispId(22)]
		void ZoomFull();
		
		[DispId(23)]
		void Zoom([In] int Start, [In] int End);
		
		[DispId(24)]
		void Refresh();
		
		[DispId(25)]
		void ZoomVertical([In] int Procent = 100);
		
		[DispId(26)]
		void SaveWaveImage([In] [MarshalAs(UnmanagedType.BStr)] string fileBMP);
		
		[DispId(30)]
		void Undo();
		
		[DispId(31)]
		void Redo();
		
		[DispId(40)]
		void Copy();
		
		[DispId(41)]
		void Cut();
		
		[DispId(42)]
		void Paste();
		
		[DispId(43)]
		void PasteFromFile([In] [MarshalAs(UnmanagedType.BStr)] string fileName);
		
		[DispId(44)]
		void Mix([In] float AmplifySelect, [In] float AmplifyPaste);
		
		[DispId(45)]
		void MixFromFile([In] float AmplifySelect, [In] [MarshalAs(UnmanagedType.BStr)] string fileNamePaste, [In] float AmplifyPaste);
		
		[DispId(46)]
		void PasteFromClipboard();
		
		[DispId(47)]
		void CopyToClipboard();
		
		[DispId(48)]
		void DeleteSelect();
		
		[DispId(110)]
		void ConvertSampleType([In] FrequencyConstants Frequency = FrequencyConstants.FQ_44_KHZ, [In] ChannelsConstants Channels = ChannelsConstants.STEREO);
		
		[DispId(130)]
		void BeginOperations();
		
		[DispId(131)]
		void EndOperations();
		
		[DispId(500)]
		void Register([In] [MarshalAs(UnmanagedType.BStr)] string bstrUser, [In] [MarshalAs(UnmanagedType.BStr)] string bstrPassword);
		
		[DispId(150)]
		short TypeBorder
		{
			[DispId(150)]
			get;
			[DispId(150)]
			set;
		}
		
		[DispId(151)]
		MousePointerConstants MousePointer
		{
			[DispId(151)]
			get;
			[DispId(151)]
			set;
		}
		
		[DispId(152)]
		string MouseCustom
		{
			[return: MarshalAs(UnmanagedType.BStr)] [DispId(152)]
			get;
			[param: MarshalAs(UnmanagedType.BStr)] [DispId(152)]
			set;
		}
		
		[DispId(153)]
		bool MouseEventsEnabled
		{
			[DispId(153)]
			get;
			[DispId(153)]
			set;
		}
		
		[DispId(154)]
		TypeViewConstants TypeView
		{
			[DispId(154)]
			get;
			[DispId(154)]
			set;
		}
		
		[DispId(155)]
		string TempDirectory
		{
			[return: MarshalAs(UnmanagedType.BStr)] [DispId(155)]
			get;
			[param: MarshalAs(UnmanagedType.BStr)] [DispId(155)]
			set;
		}
		
		[DispId(156)]
		string TempFileName
		{
			[return: MarshalAs(UnmanagedType.BStr)] [DispId(156)]
			get;
			[param: MarshalAs(UnmanagedType.BStr)] [DispId(156)]
			set;
		}
		
		[DispId(157)]
		int UndoRedoCount
		{
			[DispId(157)]
			get;
			[DispId(157)]
			set;
		}
		
		[DispId(158)]
		bool UndoEnabled
		{
			[DispId(158)]
			get;
		}
		
		[DispId(159)]
		bool RedoEnabled
		{
			[DispId(159)]
			get;
		}
		
		[DispId(200)]
		AudioEditor2Scale ScaleX
		{
			[return: MarshalAs(UnmanagedType.Interface)] [DispId(200)]
			get;
			[param: MarshalAs(UnmanagedType.Interface)] [DispId(200)]
			set;
		}
		
		[DispId(201)]
		AudioEditor2Scale ScaleY
		{
			[return: MarshalAs(UnmanagedType.Interface)] [DispId(201)]
			get;
			[param: MarshalAs(UnmanagedType.Interface)] [DispId(201)]
			set;
		}
		
		[DispId(202)]
		AudioEditor2Colors Colors
		{
			[return: MarshalAs(UnmanagedType.Interface)] [DispId(202)]
			get;
			[param: MarshalAs(UnmanagedType.Interface)] [DispId(202)]
			set;
		}
		
		[DispId(203)]
		AudioEditor2FileInfo FileInfo
		{
			[return: MarshalAs(UnmanagedType.Interface)] [DispId(203)]
			get;
		}
		
		[DispId(204)]
		AudioEditor2Device DeviceInput
		{
			[return: MarshalAs(UnmanagedType.Interface)] [DispId(204)]
			get;
		}
		
		[DispId(205)]
		AudioEditor2Device DeviceOutput
		{
			[return: MarshalAs(UnmanagedType.Interface)] [DispId(205)]
			get;
		}
		
		[DispId(206)]
		AudioEditor2Recorder Recorder
		{
			[return: MarshalAs(UnmanagedType.Interface)] [DispId(206)]
			get;
		}
		
		[DispId(208)]
		AudioEditor2Transform Transform
		{
			[return: MarshalAs(UnmanagedType.Interface)] [DispId(208)]
			get;
		}
		
		[DispId(209)]
		AudioEditor2Position Position
		{
			[return: MarshalAs(UnmanagedType.Interface)] [DispId(209)]
			get;
		}
		
		[DispId(210)]
		AudioEditor2Channel Channels
		{
			[return: MarshalAs(UnmanagedType.Interface)] [DispId(210)]
			get;
		}
		
		[DispId(211)]
		AudioEditor2Markers Markers
		{
			[return: MarshalAs(UnmanagedType.Interface)] [DispId(211)]
			get;
		}
		
		[DispId(212)]
		AudioEditor2FileFormat FileFormat
		{
			[return: MarshalAs(UnmanagedType.Interface)] [DispId(212)]
			get;
		}
		
		[DispId(220)]
		ErrorConstants LastErrorNum
		{
			[DispId(220)]
			get;
		}
		
		[DispId(222)]
		short Status
		{
			[DispId(222)]
			get;
		}
		
		[DispId(290)]
		short RecordVisualizationType
		{
			[DispId(290)]
			get;
			[DispId(290)]
			set;
		}
		
		[DispId(291)]
		bool MarkerBarEnabled
		{
			[DispId(291)]
			get;
			[DispId(291)]
			set;
		}
		
		[DispId(292)]
		bool MarkerBackgroundEnabled
		{
			[DispId(292)]
			get;
			[DispId(292)]
			set;
		}
		
		[DispId(401)]
		int FileBufferSize
		{
			[DispId(401)]
			get;
			[DispId(401)]
			set;
		}
		
		[DispId(1001)]
		bool PlaySpeedEnabled
		{
			[DispId(1001)]
			get;
			[DispId(1001)]
			set;
		}
		
		[DispId(1002)]
		float PlaySpeedPercent
		{
			[DispId(1002)]
			get;
			[DispId(1002)]
			set;
		}
		
		[DispId(1005)]
		bool MarkerToolTipEnabled
		{
			[DispId(1005)]
			get;
			[DispId(1005)]
			set;
		}
		
		[DispId(1006)]
		bool MarkerMouseEventEnabled
		{
			[DispId(1006)]
			get;
			[DispId(1006)]
			set;
		}
		
		[DispId(1007)]
		short MarkerBitmapType
		{
			[DispId(1007)]
			get;
			[DispId(1007)]
			set;
		}
	}
	
	/// <summary>
	/// Interface of the device line.
	/// </summary>
	[ComImport()]
	[Guid("75D4FBAD-BD64-5D9F-B2BA-28838689A44C")]
	[TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
	public interface IAudioEditor2DeviceLine
	{
		[SpecialName]
		[DispId(8)]
		[return: MarshalAs(UnmanagedType.Struct)]
		object get_AdvancedValue([In] short index);
		
		[SpecialName]
		[DispId(8)]
		void set_AdvancedValue([In] short index, [In] [MarshalAs(UnmanagedType.Struct)] object pVal);
	}
	
	/// <summary>
	/// Interface of the file format.
	/// </summary>
	[ComImport()]
	[Guid("154C704B-C0FD-5993-8343-EF9F35D4EFB6")]
	[TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
	public interface IAudioEditor2FileFormat
	{
		[DispId(1)]
		bool SetFormatFromMenu();
		
		[DispId(2)]
		void SetFormatLikeSample([In] [MarshalAs(UnmanagedType.BStr)] string fileName);
		
		[DispId(3)]
		void SetFormatPCM([In] FrequencyConstants Frequency = FrequencyConstants.FQ_8_KHZ, [In] ChannelsConstants nChannels = ChannelsConstants.MONO, [In] BitsPerSampleConstants BitsPerSample = BitsPerSampleConstants.BPS_16_BIT);
		
		[DispId(4)]
		void SetFormatRAW([In] RawTypeCompressConstants TypeCompress = RawTypeCompressConstants.PCM, [In] FrequencyConstants Frequency = FrequencyConstants.FQ_44_KHZ, [In] ChannelsConstants nChannels = ChannelsConstants.STEREO, [In] BitsPerSampleConstants BitsPerSample = BitsPerSampleConstants.BPS_16_BIT);
		
		[DispId(5)]
		void SetFormatALAW([In] FrequencyConstants Frequency = FrequencyConstants.FQ_8_KHZ, [In] ChannelsConstants nChannels = ChannelsConstants.MONO);
		
		[DispId(6)]
		void SetFormatULAW([In] FrequencyConstants Frequency = FrequencyConstants.FQ_8_KHZ, [In] ChannelsConstants nChannels = ChannelsConstants.MONO);
		
		[DispId(7)]
		void SetFormatADPCM([In] FrequencyConstants Frequency = FrequencyConstants.FQ_44_KHZ, [In] ChannelsConstants nChannels = ChannelsConstants.STEREO);
		
		[DispId(8)]
		void SetFormatGSM([In] FrequencyConstants Frequency = FrequencyConstants.FQ_8_KHZ);
		
		[DispId(9)]
		void SetFormatVOX([In] FrequencyConstants Frequency = FrequencyConstants.FQ_8_KHZ);
		
		[DispId(10)]
		void SetFormatDSP();
		
		[DispId(11)]
		void SetFormatMP2([In] FrequencyConstants Frequency = FrequencyConstants.FQ_44_KHZ, [In] BitrateConstants Bitrate = BitrateConstants.BR_128_KBPS, [In] ChannelsConstants nChannels = ChannelsConstants.STEREO);
		
		[DispId(12)]
		void SetFormatMP3([In] FrequencyConstants Frequency = FrequencyConstants.FQ_44_KHZ, [In] BitrateConstants Bitrate = BitrateConstants.BR_128_KBPS, [In] ChannelsConstants nChannels = ChannelsConstants.STEREO);
		
		[DispId(13)]
		void SetFormatMP3Ex([In] [MarshalAs(UnmanagedType.Interface)] AudioEditor2LameEnc LameFormat);
		
		[DispId(14)]
		void SetFormatOggVorbis([In] FrequencyConstants Frequency = FrequencyConstants.FQ_44_KHZ, [In] ChannelsConstants nChannels = ChannelsConstants.STEREO, [In] BitrateConstants NominalBitrate = BitrateConstants.BR_128_KBPS, [In] BitrateConstants MinBitrate = BitrateConstants.BR_NONE, [In] BitrateConstants MaxBitrate = BitrateConstants.BR_NONE, [In] short Quality = -1);
		
		[DispId(15)]
		void SetFormatWMA([In] int Profile = 39);
		
		[DispId(16)]
		void SetFormatG721([In] FrequencyConstants Frequency = FrequencyConstants.FQ_8_KHZ);
		
		[DispId(17)]
		void SetFormatG723([In] FrequencyConstants Frequency = FrequencyConstants.FQ_8_KHZ, [In] BitsPerSampleConstants BitsPerSample = BitsPerSampleConstants.BPS_3_BIT);
		
		[DispId(18)]
		void SetFormatG726([In] FrequencyConstants Frequency = FrequencyConstants.FQ_8_KHZ, [In] BitsPerSampleConstants BitsPerSample = BitsPerSampleConstants.BPS_4_BIT);
		
		[DispId(30)]
		bool IsFormatMpegAvailable([In] FrequencyConstants Frequency, [In] BitrateConstants Bitrate, [In] ChannelsConstants Channels);
		
		[DispId(31)]
		bool IsFormatOggVorbisAvailable([In] FrequencyConstants Frequency, [In] ChannelsConstants nChannels, [In] BitrateConstants NominalBitrate, [In] BitrateConstants MinBitrate = BitrateConstants.BR_NONE, [In] BitrateConstants MaxBitrate = BitrateConstants.BR_NONE);
	}
	
	/// <summary>
	/// Interface of the file information.
	/// </summary>
	[ComImport()]
	[Guid("DD9DE44D-6BF1-58C4-994E-92CC7B90D70C")]
	[TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
	public interface IAudioEditor2FileInfo
	{
		[DispId(1)]
		[return: MarshalAs(UnmanagedType.BStr)]
		string GenreToString([In] short nGenre);
		
		[DispId(100)]
		bool SaveExtraInfoEnabled
		{
			[DispId(100)]
			get;
			[DispId(100)]
			set;
		}
	}
	
	/// <summary>
	/// Interface of the LAME encoder settings.
	/// </summary>
	[ComImport()]
	[Guid("165C2088-A92C-5490-88B6-47F2FBD9DDE8")]
	[TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
	public interface IAudioEditor2LameEnc
	{
		[DispId(1)]
		void SetParamsFromCommandLine([In] [MarshalAs(UnmanagedType.BStr)] string CommandLine);
		
		[DispId(2)]
		void SetParamsFromPreset([In] short Preset = 0);
		
		[DispId(3)]
		void SetParamsFromAltPreset([In] short Preset = 0);
		
		[DispId(100)]
		BitrateConstants Bitrate
		{
			[DispId(100)]
			get;
			[DispId(100)]
			set;
		}
		
		[DispId(101)]
		ChannelsConstants Channels
		{
			[DispId(101)]
			get;
			[DispId(101)]
			set;
		}
		
		[DispId(102)]
		FrequencyConstants Frequency
		{
			[DispId(102)]
			get;
			[DispId(102)]
			set;
		}
	}
	
	/// <summary>
	/// Interface of the markers.
	/// </summary>
	[ComImport()]
	[Guid("6F75C4AC-983F-5341-8173-6C3DEA0DAC7E")]
	[TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
	public interface IAudioEditor2Markers
	{
		[DispId(1)]
		void Insert([In] int Position, [In] int Length, [In] [MarshalAs(UnmanagedType.BStr)] string Label, [In] [MarshalAs(UnmanagedType.BStr)] string Note = "");
		
		[DispId(2)]
		void Delete();
		
		[DispId(100)]
		int Count
		{
			[DispId(100)]
			get;
		}
		
		[DispId(101)]
		int Num
		{
			[DispId(101)]
			get;
			[DispId(101)]
			set;
		}
		
		[DispId(102)]
		int Position
		{
			[DispId(102)]
			get;
			[DispId(102)]
			set;
		}
		
		[DispId(103)]
		int Length
		{
			[DispId(103)]
			get;
			[DispId(103)]
			set;
		}
		
		[DispId(104)]
		string Label
		{
			[return: MarshalAs(UnmanagedType.BStr)] [DispId(104)]
			get;
			[param: MarshalAs(UnmanagedType.BStr)] [DispId(104)]
			set;
		}
		
		[DispId(105)]
		string Note
		{
			[return: MarshalAs(UnmanagedType.BStr)] [DispId(105)]
			get;
			[param: MarshalAs(UnmanagedType.BStr)] [DispId(105)]
			set;
		}
		
		[DispId(106)]
		uint Color
		{
			[DispId(106)]
			get;
			[DispId(106)]
			set;
		}
	}
	
	/// <summary>
	/// Interface of the positions and selection.
	/// </summary>
	[ComImport()]
	[Guid("47D759C3-44C0-544B-8663-CF20D7AA01BB")]
	[TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
	public interface IAudioEditor2Position
	{
		[DispId(1)]
		int SecToSamples([In] int Millisec);
		
		[DispId(2)]
		int SamplesToSec([In] int Samples);
		
		[DispId(3)]
		void GoToMarker([In] int Num);
		
		[DispId(100)]
		int CurrentPosition
		{
			[DispId(100)]
			get;
			[DispId(100)]
			set;
		}
		
		[DispId(101)]
		int TotalSamples
		{
			[DispId(101)]
			get;
		}
		
		[DispId(102)]
		int StartSelect
		{
			[DispId(102)]
			get;
			[DispId(102)]
			set;
		}
		
		[DispId(103)]
		int EndSelect
		{
			[DispId(103)]
			get;
			[DispId(103)]
			set;
		}
		
		[DispId(104)]
		bool Selected
		{
			[DispId(104)]
			get;
			[DispId(104)]
			set;
		}
		
		[DispId(105)]
		int StartView
		{
			[DispId(105)]
			get;
			[DispId(105)]
			set;
		}
	}
	
	/// <summary>
	/// Interface of the scale.
	/// </summary>
	[ComImport()]
	[Guid("2615C06E-5284-5FEF-9613-06718A1FFB84")]
	[TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
	public interface IAudioEditor2Scale
	{
		[SpecialName]
		[DispId(1)]
		void let_Font([In] [MarshalAs(UnmanagedType.Interface)] [ComAliasName("stdole.IFontDisp")] stdole.IFontDisp pVal);
		
		[DispId(1)]
		stdole.IFontDisp Font
		{
			[return: MarshalAs(UnmanagedType.Interface)] [DispId(1)]
			get;
			[param: MarshalAs(UnmanagedType.Interface)] [DispId(1)]
			set;
		}
		
		[DispId(100)]
		short Type
		{
			[DispId(100)]
			get;
			[DispId(100)]
			set;
		}
		
		[DispId(101)]
		bool Grid
		{
			[DispId(101)]
			get;
			[DispId(101)]
			set;
		}
	}
	
	/// <summary>
	/// Interface of the colours.
	/// </summary>
	[ComImport()]
	[Guid("55BA8C65-CF7E-5A79-A359-CC79F330C3CF")]
	[TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
	public interface IAudioEditor2Colors
	{
		[DispId(100)]
		uint Background
		{
			[DispId(100)]
			get;
			[DispId(100)]
			set;
		}
		
		[DispId(101)]
		uint Scales
		{
			[DispId(101)]
			get;
			[DispId(101)]
			set;
		}
		
		[DispId(102)]
		uint Font
		{
			[DispId(102)]
			get;
			[DispId(102)]
			set;
		}
		
		[DispId(103)]
		uint AnalogWaveform
		{
			[DispId(103)]
			get;
			[DispId(103)]
			set;
		}
		
		[DispId(104)]
		uint DigitalWaveform
		{
			[DispId(104)]
			get;
			[DispId(104)]
			set;
		}
		
		[DispId(105)]
		uint SelectAnalogWaveform
		{
			[DispId(105)]
			get;
			[DispId(105)]
			set;
		}
		
		[DispId(106)]
		uint SelectDigitalWaveform
		{
			[DispId(106)]
			get;
			[DispId(106)]
			set;
		}
		
		[DispId(107)]
		uint SelectBackground
		{
			[DispId(107)]
			get;
			[DispId(107)]
			set;
		}
		
		[DispId(108)]
		uint Cursor
		{
			[DispId(108)]
			get;
			[DispId(108)]
			set;
		}
		
		[DispId(109)]
		uint PlayCursor
		{
			[DispId(109)]
			get;
			[DispId(109)]
			set;
		}
		
		[DispId(110)]
		uint RangeMarkerBackground
		{
			[DispId(110)]
			get;
			[DispId(110)]
			set;
		}
	}
	
	/// <summary>
	/// The colours, as the editor hands it out.
	/// </summary>
	[ComImport()]
	[Guid("FA8BFBB5-EB69-5220-B2DB-C21E4E9F9982")]
	public interface AudioEditor2Colors : IAudioEditor2Colors
	{
	}
	
	/// <summary>
	/// Interface of the sound device.
	/// </summary>
	[ComImport()]
	[Guid("B68DCBAF-90C0-5F30-85F0-DD063058DE60")]
	[TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
	public interface IAudioEditor2Device
	{
		[DispId(100)]
		short Num
		{
			[DispId(100)]
			get;
			[DispId(100)]
			set;
		}
		
		[DispId(101)]
		string Name
		{
			[return: MarshalAs(UnmanagedType.BStr)] [DispId(101)]
			get;
		}
	}
	
	/// <summary>
	/// The sound device, as the editor hands it out.
	/// </summary>
	[ComImport()]
	[Guid("371B4FCD-27A8-5987-9DE8-2157E0E83454")]
	public interface AudioEditor2Device : IAudioEditor2Device
	{
	}
	
	/// <summary>
	/// Interface of the recorder.
	/// </summary>
	[ComImport()]
	[Guid("A0983433-2C1C-5686-97F1-7ED1BA429CFD")]
	[TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
	public interface IAudioEditor2Recorder
	{
		[DispId(100)]
		bool AccuEnabled
		{
			[DispId(100)]
			get;
			[DispId(100)]
			set;
		}
		
		[DispId(101)]
		int AccuAttackTime
		{
			[DispId(101)]
			get;
			[DispId(101)]
			set;
		}
		
		[DispId(102)]
		int AccuAttackLevel
		{
			[DispId(102)]
			get;
			[DispId(102)]
			set;
		}
		
		[DispId(103)]
		int AccuReleaseTime
		{
			[DispId(103)]
			get;
			[DispId(103)]
			set;
		}
		
		[DispId(104)]
		int AccuReleaseLevel
		{
			[DispId(104)]
			get;
			[DispId(104)]
			set;
		}
	}
	
	/// <summary>
	/// The recorder, as the editor hands it out.
	/// </summary>
	[ComImport()]
	[Guid("99CABC41-28C6-51BD-9479-A4262C8AD09A")]
	public interface AudioEditor2Recorder : IAudioEditor2Recorder
	{
	}
	
	/// <summary>
	/// Interface of the channels.
	/// </summary>
	[ComImport()]
	[Guid("7B3C041A-BBF8-5FD4-8D20-FF3AEB800394")]
	[TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
	public interface IAudioEditor2Channel
	{
		[DispId(100)]
		short Count
		{
			[DispId(100)]
			get;
		}
		
		[DispId(101)]
		short Num
		{
			[DispId(101)]
			get;
			[DispId(101)]
			set;
		}
		
		[DispId(102)]
		bool Operation
		{
			[DispId(102)]
			get;
			[DispId(102)]
			set;
		}
	}
	
	/// <summary>
	/// The channels, as the editor hands it out.
	/// </summary>
	[ComImport()]
	[Guid("318D240E-33E9-5FDB-8F22-310C2A27B317")]
	public interface AudioEditor2Channel : IAudioEditor2Channel
	{
	}
	
	/// <summary>
	/// Interface of the transforms of the selection.
	/// </summary>
	[ComImport()]
	[Guid("7ED796F4-B132-5EB5-AA58-04A2355897CE")]
	[TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
	public interface IAudioEditor2Transform
	{
		[DispId(1)]
		void Silence();
		
		[DispId(2)]
		void InsertSilence([In] int Millisec);
		
		[DispId(3)]
		void AddNoise([In] short NoiseType = 0, [In] float Amplitude = 1);
		
		[DispId(4)]
		void Reverse();
		
		[DispId(5)]
		void Invert();
		
		[DispId(6)]
		void Amplify([In] float Procent = 100);
		
		[DispId(7)]
		void Normalize([In] float Procent = 100, [In] bool RMS = false);
		
		[DispId(8)]
		void Fade([In] float ProcentStart, [In] float ProcentEnd);
		
		[DispId(9)]
		void Vibrato([In] float Level, [In] float Frequency, [In] short Shape = 0);
		
		[DispId(10)]
		void Compressor([In] float ThresholdDB, [In] float Procent, [In] float AttackMs);
		
		[DispId(11)]
		void Expander([In] float ThresholdDB, [In] float Procent, [In] float AttackMs);
		
		[DispId(12)]
		void Delay([In] float DelayMs, [In] float Level, [In] float RepeatLevel);
		
		[DispId(13)]
		void Flanger([In] float DelayRate, [In] float Level, [In] float RepeatLevel, [In] float SweepDepth, [In] float SweepLevel, [In] short Shape = 0);
		
		[DispId(14)]
		void Chorus([In] float DelayRate, [In] float Level, [In] float RepeatLevel, [In] float SweepDepth, [In] float SweepLevel, [In] short Shape = 0);
		
		[DispId(15)]
		void BandPassFilter([In] float Frequency, [In] float Bandwidth);
		
		[DispId(16)]
		void DeleteSilence([In] float ThresholdDB, [In] float AttackMs, [In] float ReleaseMs);
		
		[DispId(17)]
		void TimeStretch([In] float Procent);
		
		[DispId(18)]
		void Resample([In] float Procent);
		
		[DispId(19)]
		void PitchShift([In] float Procent);
		
		[DispId(100)]
		bool SmoothEnabled
		{
			[DispId(100)]
			get;
			[DispId(100)]
			set;
		}
		
		[DispId(101)]
		int SmoothTime
		{
			[DispId(101)]
			get;
			[DispId(101)]
			set;
		}
	}
	
	/// <summary>
	/// The transforms of the selection, as the editor hands it out.
	/// </summary>
	[ComImport()]
	[Guid("88C96A1B-69D1-5AA0-BFA5-B6C2B7A905CE")]
	public interface AudioEditor2Transform : IAudioEditor2Transform
	{
	}
	
	public partial class AudioEditor2Class
	{
		[DispId(150)]
		public virtual extern short TypeBorder
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(150)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(150)]
			set;
		}
		
		[DispId(151)]
		public virtual extern MousePointerConstants MousePointer
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(151)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(151)]
			set;
		}
		
		[DispId(152)]
		public virtual extern string MouseCustom
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[return: MarshalAs(UnmanagedType.BStr)] [DispId(152)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[param: MarshalAs(UnmanagedType.BStr)] [DispId(152)]
			set;
		}
		
		[DispId(153)]
		public virtual extern bool MouseEventsEnabled
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(153)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(153)]
			set;
		}
		
		[DispId(154)]
		public virtual extern TypeViewConstants TypeView
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(154)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(154)]
			set;
		}
		
		[DispId(155)]
		public virtual extern string TempDirectory
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[return: MarshalAs(UnmanagedType.BStr)] [DispId(155)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[param: MarshalAs(UnmanagedType.BStr)] [DispId(155)]
			set;
		}
		
		[DispId(156)]
		public virtual extern string TempFileName
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[return: MarshalAs(UnmanagedType.BStr)] [DispId(156)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[param: MarshalAs(UnmanagedType.BStr)] [DispId(156)]
			set;
		}
		
		[DispId(157)]
		public virtual extern int UndoRedoCount
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(157)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(157)]
			set;
		}
		
		[DispId(158)]
		public virtual extern bool UndoEnabled
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(158)]
			get;
		}
		
		[DispId(159)]
		public virtual extern bool RedoEnabled
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(159)]
			get;
		}
		
		[DispId(200)]
		public virtual extern AudioEditor2Scale ScaleX
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[return: MarshalAs(UnmanagedType.Interface)] [DispId(200)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[param: MarshalAs(UnmanagedType.Interface)] [DispId(200)]
			set;
		}
		
		[DispId(201)]
		public virtual extern AudioEditor2Scale ScaleY
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[return: MarshalAs(UnmanagedType.Interface)] [DispId(201)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[param: MarshalAs(UnmanagedType.Interface)] [DispId(201)]
			set;
		}
		
		[DispId(202)]
		public virtual extern AudioEditor2Colors Colors
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[return: MarshalAs(UnmanagedType.Interface)] [DispId(202)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[param: MarshalAs(UnmanagedType.Interface)] [DispId(202)]
			set;
		}
		
		[DispId(203)]
		public virtual extern AudioEditor2FileInfo FileInfo
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[return: MarshalAs(UnmanagedType.Interface)] [DispId(203)]
			get;
		}
		
		[DispId(204)]
		public virtual extern AudioEditor2Device DeviceInput
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[return: MarshalAs(UnmanagedType.Interface)] [DispId(204)]
			get;
		}
		
		[DispId(205)]
		public virtual extern AudioEditor2Device DeviceOutput
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[return: MarshalAs(UnmanagedType.Interface)] [DispId(205)]
			get;
		}
		
		[DispId(206)]
		public virtual extern AudioEditor2Recorder Recorder
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[return: MarshalAs(UnmanagedType.Interface)] [DispId(206)]
			get;
		}
		
		[DispId(208)]
		public virtual extern AudioEditor2Transform Transform
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[return: MarshalAs(UnmanagedType.Interface)] [DispId(208)]
			get;
		}
		
		[DispId(209)]
		public virtual extern AudioEditor2Position Position
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[return: MarshalAs(UnmanagedType.Interface)] [DispId(209)]
			get;
		}
		
		[DispId(210)]
		public virtual extern AudioEditor2Channel Channels
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[return: MarshalAs(UnmanagedType.Interface)] [DispId(210)]
			get;
		}
		
		[DispId(211)]
		public virtual extern AudioEditor2Markers Markers
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[return: MarshalAs(UnmanagedType.Interface)] [DispId(211)]
			get;
		}
		
		[DispId(212)]
		public virtual extern AudioEditor2FileFormat FileFormat
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[return: MarshalAs(UnmanagedType.Interface)] [DispId(212)]
			get;
		}
		
		[DispId(220)]
		public virtual extern ErrorConstants LastErrorNum
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(220)]
			get;
		}
		
		[DispId(222)]
		public virtual extern short Status
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(222)]
			get;
		}
		
		[DispId(290)]
		public virtual extern short RecordVisualizationType
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(290)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(290)]
			set;
		}
		
		[DispId(291)]
		public virtual extern bool MarkerBarEnabled
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(291)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(291)]
			set;
		}
		
		[DispId(292)]
		public virtual extern bool MarkerBackgroundEnabled
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(292)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(292)]
			set;
		}
		
		[DispId(401)]
		public virtual extern int FileBufferSize
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(401)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(401)]
			set;
		}
		
		[DispId(1001)]
		public virtual extern bool PlaySpeedEnabled
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(1001)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(1001)]
			set;
		}
		
		[DispId(1002)]
		public virtual extern float PlaySpeedPercent
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(1002)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(1002)]
			set;
		}
		
		[DispId(1005)]
		public virtual extern bool MarkerToolTipEnabled
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(1005)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(1005)]
			set;
		}
		
		[DispId(1006)]
		public virtual extern bool MarkerMouseEventEnabled
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(1006)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(1006)]
			set;
		}
		
		[DispId(1007)]
		public virtual extern short MarkerBitmapType
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(1007)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(1007)]
			set;
		}
		
		public virtual extern event _IAudioEditor2Events_DblClickEventHandler DblClick;
		
		public virtual extern event _IAudioEditor2Events_MouseDownEventHandler MouseDown;
		
		public virtual extern event _IAudioEditor2Events_MouseUpEventHandler MouseUp;
		
		public virtual extern event _IAudioEditor2Events_MouseMoveEventHandler MouseMove;
		
		public virtual extern event _IAudioEditor2Events_MeterEventHandler Meter;
		
		public virtual extern event _IAudioEditor2Events_BlockOperationEventHandler BlockOperation;
		
		public virtual extern event _IAudioEditor2Events_ChangePositionEventHandler ChangePosition;
		
		public virtual extern event _IAudioEditor2Events_EndPlayEventHandler EndPlay;
		
		public virtual extern event _IAudioEditor2Events_ChangePlayPositionEventHandler ChangePlayPosition;
		
		public virtual extern event _IAudioEditor2Events_EndOperationEventHandler EndOperation;
		
		public virtual extern event _IAudioEditor2Events_MarkerClickEventHandler MarkerClick;
		
		public virtual extern event _IAudioEditor2Events_NewMarkerEventHandler NewMarker;
		
		public virtual extern event _IAudioEditor2Events_GainChangeEventHandler GainChange;
		
		public virtual extern event _IAudioEditor2Events_ScaleXClickEventHandler ScaleXClick;
		
		public virtual extern event _IAudioEditor2Events_ScaleYClickEventHandler ScaleYClick;
		
		public virtual extern event _IAudioEditor2Events_ChangeMarkerEventHandler ChangeMarker;
	}
	
	public partial class AudioEditor2FileInfoClass
	{
		[DispId(100)]
		public virtual extern bool SaveExtraInfoEnabled
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(100)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(100)]
			set;
		}
	}
	
	public partial class AudioEditor2LameEncClass
	{
		[DispId(100)]
		public virtual extern BitrateConstants Bitrate
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(100)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(100)]
			set;
		}
		
		[DispId(101)]
		public virtual extern ChannelsConstants Channels
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(101)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(101)]
			set;
		}
		
		[DispId(102)]
		public virtual extern FrequencyConstants Frequency
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(102)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(102)]
			set;
		}
	}
	
	public partial class AudioEditor2MarkersClass
	{
		[DispId(100)]
		public virtual extern int Count
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(100)]
			get;
		}
		
		[DispId(101)]
		public virtual extern int Num
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(101)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(101)]
			set;
		}
		
		[DispId(102)]
		public virtual extern int Position
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(102)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(102)]
			set;
		}
		
		[DispId(103)]
		public virtual extern int Length
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(103)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(103)]
			set;
		}
		
		[DispId(104)]
		public virtual extern string Label
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[return: MarshalAs(UnmanagedType.BStr)] [DispId(104)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[param: MarshalAs(UnmanagedType.BStr)] [DispId(104)]
			set;
		}
		
		[DispId(105)]
		public virtual extern string Note
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[return: MarshalAs(UnmanagedType.BStr)] [DispId(105)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[param: MarshalAs(UnmanagedType.BStr)] [DispId(105)]
			set;
		}
		
		[DispId(106)]
		public virtual extern uint Color
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(106)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(106)]
			set;
		}
	}
	
	public partial class AudioEditor2PositionClass
	{
		[DispId(100)]
		public virtual extern int CurrentPosition
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(100)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(100)]
			set;
		}
		
		[DispId(101)]
		public virtual extern int TotalSamples
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(101)]
			get;
		}
		
		[DispId(102)]
		public virtual extern int StartSelect
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(102)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(102)]
			set;
		}
		
		[DispId(103)]
		public virtual extern int EndSelect
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(103)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(103)]
			set;
		}
		
		[DispId(104)]
		public virtual extern bool Selected
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(104)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(104)]
			set;
		}
		
		[DispId(105)]
		public virtual extern int StartView
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(105)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(105)]
			set;
		}
	}
	
	public partial class AudioEditor2ScaleClass
	{
		[DispId(1)]
		public virtual extern stdole.IFontDisp Font
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[return: MarshalAs(UnmanagedType.Interface)] [DispId(1)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[param: MarshalAs(UnmanagedType.Interface)] [DispId(1)]
			set;
		}
		
		[DispId(100)]
		public virtual extern short Type
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(100)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(100)]
			set;
		}
		
		[DispId(101)]
		public virtual extern bool Grid
		{
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(101)]
			get;
			[MethodImpl(MethodImplOptions.InternalCall)]
			[DispId(101)]
			set;
		}
	}
}
