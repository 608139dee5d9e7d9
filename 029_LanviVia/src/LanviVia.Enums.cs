// Enumerations of the LanviVia type library that the interop types and their callers use.
// Frequencies are in Hz, channels a count, bitrates in kbps and bits per sample a count, as the
// suite's AudioFormat values passed straight to them are; names that mean the same setting share
// its value; the other members are numbered in order.
namespace LanviVia
{
	using System;
	
	public enum FormatTypeConstants
	{
		DEFAULT = 0,
		auFormatTypeUnknown = DEFAULT,
		ftDefault = DEFAULT,
		saePCM = 1,
		saeMP2 = 2,
		saeMP3 = 3,
		saeOGG = 4,
		feWAV = 5,
		ePsAudioEditorSaveWAV = 6,
		eMP3 = 7,
		SQFT_STEREO = 8
	}
	
	public enum FrequencyConstants
	{
		FQ_8_KHZ = 8000,
		FQ_44_KHZ = 44100,
		auFrequency44100 = FQ_44_KHZ
	}
	
	public enum ChannelsConstants
	{
		MONO = 1,
		STEREO = 2,
		auChannels2 = STEREO
	}
	
	public enum BitrateConstants
	{
		BR_NONE = 0,
		BR_128_KBPS = 128
	}
	
	public enum BitsPerSampleConstants
	{
		BPS_3_BIT = 3,
		BPS_4_BIT = 4,
		BPS_16_BIT = 16,
		audPCM16 = BPS_16_BIT
	}
	
	public enum PlayTypeConstants
	{
		NORMALPLAY = 1,
		auPlayTypeSelect = NORMALPLAY
	}
	
	public enum RecordTypeConstants
	{
		RECORD_MIX = 0,
		auRecordTypeNew = 1
	}
	
	public enum RawTypeCompressConstants
	{
		PCM = 0
	}
	
	public enum MousePointerConstants
	{
	}
	
	public enum TypeViewConstants
	{
	}
	
	public enum ErrorConstants
	{
	}
}
