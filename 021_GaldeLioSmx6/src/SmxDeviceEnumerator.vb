Imports System.Runtime.InteropServices
Imports GaldeLio.Smx6.Smx


''' <summary>
''' Holds information about a Smx device.
''' </summary>
<DebuggerDisplay("{Name} ({Type}), WaveID: {WaveDeviceId}, {SmxOutputCount} Smx Devices")>
Public Class SmxDeviceInfo

#Region "Public Properties"

	' The type of device
	Public ReadOnly Property Type As DeviceTypeEnum
	' The name of the device.
	Public ReadOnly Property Name As String
	' the number of Smx devices found.
	Public ReadOnly Property SmxOutputCount As Integer
	' The name of the Smx device.  This is actually an identifier (GUID)
	Public ReadOnly Property Id As String
	' The Wave Device ID
	Public ReadOnly Property WaveDeviceId As Short = -1
	' The index of the device
	Public ReadOnly Property Index As Integer = -1

	''' <summary>
	''' This backing field exists because the setter is Friend while the getter is public. Only
	''' this assembly, in EnumerateDevices, marks the default.
	''' </summary>
	Private _isDefault As Boolean

	' Is this the default audio device?
	Public Property IsDefault As Boolean
		Get
			Return _isDefault
		End Get
		Friend Set(value As Boolean)
			_isDefault = value
		End Set
	End Property

#End Region


	' Instanciates a new SmxDeviceInfo object.
	Public Sub New(id As String,
	               deviceName As String,
	               deviceType As DeviceTypeEnum,
	               numSmxOutputs As UInt32,
	               index As Int32,
	               waveDeviceIndex As Short)

		_Id = id
		_Name = deviceName
		_Type = deviceType
		' CInt throws OverflowException above Integer.MaxValue. The values passed here come
		' from a 16-bit channel count.
		_SmxOutputCount = CInt(numSmxOutputs)
		_Index = index
		' This overwrites the -1 initializer. The constructor stores -1 when no wave ID was
		' found.
		_WaveDeviceId = waveDeviceIndex
	End Sub

	Friend Sub SetFormat(devFormat As SmxAudioFormat)
		' _format is the backing field of the Format auto property, since names ignore case.
		' Until this runs, Format holds zero frequency, bits and channels.
		_format = devFormat
	End Sub

	Public ReadOnly Property Format As SmxAudioFormat

	''' <summary>
	''' Only 1 and 2 are named. CType at construction keeps other counts numerically, so 6
	''' channels gives Channels = 6 with no named member.
	''' </summary>
	Public Enum ChannelsEnum
		Mono = 1
		' Two channels.
		Stereo = 2
	End Enum

End Class


''' <summary>
''' Describes the audio format of a Smx device.
''' </summary>
<DebuggerDisplay("{Frequency}Hz, {BitsPerSample}-bit, {Channels}")>
Public Structure SmxAudioFormat

	' The sample rate in Hz.
	Public ReadOnly Property Frequency As Integer
	' The number of bits per sample.
	Public ReadOnly Property BitsPerSample As Integer
	' The channel layout.
	Public ReadOnly Property Channels As SmxDeviceInfo.ChannelsEnum

	' Instanciates a new SmxAudioFormat value.
	Public Sub New(audioFrequency As Integer,
	               bitsPerSample As Integer,
	               audioChannels As SmxTypes.SmxChannelsEnum)

		_Frequency = audioFrequency
		_BitsPerSample = bitsPerSample
		_Channels = CType(audioChannels, SmxDeviceInfo.ChannelsEnum)
	End Sub

End Structure


''' <summary>
''' Static class to enumerate the available Smx devices.
''' </summary>
Public NotInheritable Class SmxDeviceEnumerator


#Region "Private Variables"

	''' <summary>
	''' Nothing means not yet enumerated. The property getters below enumerate on first access.
	''' </summary>
	Private Shared _RenderDevices As List(Of SmxDeviceInfo) = Nothing
	Private Shared _CaptureDevices As List(Of SmxDeviceInfo) = Nothing
	Private Shared _WaveDeviceIdsEnabled As Boolean

#End Region

#Region "Public Properties"

	' Gets the render devices.
	Public Shared ReadOnly Property RenderDevices As List(Of SmxDeviceInfo)
		Get
			' Enumeration runs on first access only. Later reads return the cached list until
			' EnumerateDevices is called again.
			If _RenderDevices Is Nothing Then
				EnumerateDevices(DeviceTypeEnum.Render)
			End If

			' EnumerateDevices clears the old list and then replaces it. A caller holding an
			' earlier list sees it emptied, not refreshed.
			Return _RenderDevices
		End Get
	End Property


	' Gets the Capture devices.
	Public Shared ReadOnly Property CaptureDevices As List(Of SmxDeviceInfo)
		Get
			If _CaptureDevices Is Nothing Then
				EnumerateDevices(DeviceTypeEnum.Capture)
			End If

			Return _CaptureDevices
		End Get
	End Property


	' If true try to derive the waveDeviceId from the DirectSound KSProperty.
	Public Shared ReadOnly Property WaveDeviceIdsEnabled As Boolean
		Get
			Return _WaveDeviceIdsEnabled
		End Get
	End Property

#End Region


	''' <summary>
	''' Enumerate the specified device type.
	''' </summary>
	''' <param name="deviceType">The device type to enumerate.</param>
	''' <returns>An IEnumerable list of devices of the specified type.</returns>
	Public Shared Function EnumerateDevices(deviceType As DeviceTypeEnum) As IEnumerable(Of SmxDeviceInfo)

		' The dsound library must be loaded to be compatible with Windows 7 
		' (otherwise the method below will fail).
		Dim hDSound = IntPtr.Zero

		' The class factory object for the dsound driver.
		Dim pClassFactory As IClassFactory = Nothing
		' The KS Property set used to retrieve the Wave Device IDs from the dsound driver.
		Dim pKsPropertySet As IKsPropertySet = Nothing

		' The default device of the specified type.
		Dim defaultSmxDevice As SmxDeviceInfo = Nothing

		' This uses a 44100 Hz rate when the library has not been initialised yet.
		If Not IsInitialised Then
			InitialiseLibrary(___BRDebug.DebugMode, 44100UI)
		End If

		___BRDebug.EnterMethod()

		Dim pDevices As MediaFoundation.IMMDeviceCollection = Nothing
		Dim pDevice As MediaFoundation.IMMDevice = Nothing
		Dim iHr As Integer
		Dim deviceCount As Integer
		Dim deviceInfo As SmxDeviceInfo
		Dim devices As New List(Of SmxDeviceInfo)

		' Load the dsound library.
		Try
			' Any failure loading dsound or obtaining the property set only disables wave ID
			' lookup. Enumeration still continues.
			hDSound = NativeMethods.LoadLibraryW("dsound.dll")
			Dim dsoundGetClassObject = CType(Marshal.GetDelegateForFunctionPointer(NativeMethods.GetProcAddress(hDSound, "DllGetClassObject"), GetType(DllGetClassObjectDelegate)), DllGetClassObjectDelegate)
			' Obtain an IClassFactory.
			iHr = dsoundGetClassObject(MediaFoundation.Guids.CLSID_DirectSoundPrivate, MediaFoundation.Guids.IID_IClassFactory, pClassFactory)
			Marshal.ThrowExceptionForHR(iHr)
			' Use the IClassFactory CreateInstance to obtain an IKsPropertySet
			iHr = pClassFactory.CreateInstance(Nothing, MediaFoundation.Guids.IID_IKsPropertySet, pKsPropertySet)
			Marshal.ThrowExceptionForHR(iHr)
			_WaveDeviceIdsEnabled = True
		Catch ex As Exception
			_WaveDeviceIdsEnabled = False
		End Try

		Try

			If deviceType = DeviceTypeEnum.Render Then
				If _RenderDevices IsNot Nothing Then
					_RenderDevices.Clear()
				End If
				' The default is resolved before enumeration. If it fails, Nothing comes back
				' and no device is flagged IsDefault.
				defaultSmxDevice = ResolveDefaultRenderDevice()
			ElseIf deviceType = DeviceTypeEnum.Capture Then
				If _CaptureDevices IsNot Nothing Then
					_CaptureDevices.Clear()
				End If
				defaultSmxDevice = ResolveDefaultCaptureDevice()
			Else
				' The exception passes through the Catch below, which logs and rethrows it,
				' and the Finally still releases everything.
				Throw New ArgumentException("The device type specified is invalid.")
			End If

			' Only active endpoints are listed. Disabled, unplugged and not-present endpoints
			' are left out.
			MMDeviceEnumerator.EnumAudioEndpoints(If(deviceType = DeviceTypeEnum.Render, MediaFoundation.DataFlow.Render, MediaFoundation.DataFlow.Capture), Wasapi.DeviceState.DEVICE_STATE_ACTIVE, pDevices)
			pDevices.GetCount(deviceCount)
			For i = 0 To deviceCount - 1
				' This releases the previous iteration's device before Item overwrites the
				' reference. The last one is released in Finally.
				SmxMethods.FinalReleaseComObject(pDevice, "pDevice")
				Try
					pDevices.Item(i, pDevice)
				Catch ex As Exception
					' An endpoint that cannot be fetched is skipped, so the list can hold
					' fewer than deviceCount entries.
					Continue For
				End Try

				' GetDevice returns Nothing on any failure. That device is then left out.
				deviceInfo = GetDevice(pDevice, deviceType, i, pKsPropertySet)
				If deviceInfo IsNot Nothing Then
					devices.Add(deviceInfo)
				End If
			Next

			' Sort the devices using their names.
			devices.Sort(Function(a As SmxDeviceInfo, b As SmxDeviceInfo) a.Name.CompareTo(b.Name))

			' After the sort, Index no longer matches list position; it keeps the enumeration
			' order. IsDefault is compared by Id because the default is a separate
			' SmxDeviceInfo object.
			If defaultSmxDevice IsNot Nothing Then
				For Each dev In devices
					dev.IsDefault = dev.Id.Equals(defaultSmxDevice.Id)
				Next
			End If

			If deviceType = DeviceTypeEnum.Render Then
				' A new list object replaces the cached one on every call.
				_RenderDevices = devices
			ElseIf deviceType = DeviceTypeEnum.Capture Then
				_CaptureDevices = devices
			End If

		Catch ex As Exception
			___BRDebug.AppendException2(ex)
			Throw
		Finally
			SmxMethods.FinalReleaseComObject(pDevices, "pDevices")
			SmxMethods.FinalReleaseComObject(pDevice, "pDevice")
			SmxMethods.FinalReleaseComObject(pClassFactory, "pClassFactory")
			SmxMethods.FinalReleaseComObject(pKsPropertySet, "pKsPropertySet")
			' The library is freed only after the COM objects obtained from it are released.
			' Releasing them after unloading would call into unmapped code.
			NativeMethods.FreeLibrary(hDSound)
			___BRDebug.ExitMethod()
		End Try

		Return devices
	End Function


	''' <summary>
	''' Returns the default Render device.
	''' </summary>
	''' <returns>The default render device encapsulated as a SmxDeviceInfo instance.</returns>
	Public Shared Function ResolveDefaultRenderDevice() As SmxDeviceInfo
		Dim pDevice As MediaFoundation.IMMDevice = Nothing
		Dim dev As SmxDeviceInfo = Nothing

		___BRDebug.EnterMethod()

		Try
			MMDeviceEnumerator.GetDefaultAudioEndpoint(MediaFoundation.DataFlow.Render, MediaFoundation.Role.Console, pDevice)
			' With index -1 and no property set, this object carries Index -1 and WaveDeviceId
			' -1. It is used only for its Id.
			dev = GetDevice(pDevice, DeviceTypeEnum.Render, -1, Nothing)
		Catch ex As Exception
			___BRDebug.AppendException2(ex)
		Finally
			SmxMethods.FinalReleaseComObject(pDevice, "pDevice")
			___BRDebug.ExitMethod()
		End Try

		Return dev
	End Function


	''' <summary>
	''' Returns the default Capture device.
	''' </summary>
	''' <returns>The default capture device encapsulated as a SmxDeviceInfo instance.</returns>
	Public Shared Function ResolveDefaultCaptureDevice() As SmxDeviceInfo
		Dim pDevice As MediaFoundation.IMMDevice = Nothing
		Dim dev As SmxDeviceInfo = Nothing

		___BRDebug.EnterMethod()

		Try
			MMDeviceEnumerator.GetDefaultAudioEndpoint(MediaFoundation.DataFlow.Capture, MediaFoundation.Role.Console, pDevice)
			' With index -1 and no property set, this object carries Index -1 and WaveDeviceId
			' -1. It is used only for its Id.
			dev = GetDevice(pDevice, DeviceTypeEnum.Capture, -1, Nothing)
		Catch ex As Exception
			___BRDebug.AppendException2(ex)
		Finally
			SmxMethods.FinalReleaseComObject(pDevice, "pDevice")
			___BRDebug.ExitMethod()
		End Try

		Return dev
	End Function


	''' <summary>
	''' Returns the device info for the device provided.
	''' </summary>
	''' <param name="pDevice"></param>
	''' <param name="deviceType"></param>
	''' <param name="index"></param>
	''' <param name="pKsPropertySet"></param>
	''' <returns></returns>
	Private Shared Function GetDevice(pDevice As MediaFoundation.IMMDevice, deviceType As DeviceTypeEnum, index As Integer, pKsPropertySet As IKsPropertySet) As SmxDeviceInfo
		Dim df As SmxTypes.WAVEFORMATEX

		___BRDebug.EnterMethod()

		Dim pwfxDevice As IntPtr = IntPtr.Zero
		Dim pwszID As IntPtr = IntPtr.Zero
		Dim pAudioClient As Wasapi.IAudioClient = Nothing
		Dim pPropertyStore As COM.IPropertyStore = Nothing
		Dim deviceInfo As SmxDeviceInfo = Nothing

#Region "GetSmxDevice"

		Try

			Dim iHr As Integer
			Dim pointer As Object = Nothing
			Dim pPropVariant As COM.PropVariant
			Dim waveDeviceId As Integer = -1

			' Activate the device so we can get the format.
			pDevice.Activate(MediaFoundation.Guids.IID_IAudioClient, COM.CLS_CTX.INPROC_SERVER, IntPtr.Zero, pointer)
			pAudioClient = DirectCast(pointer, Wasapi.IAudioClient)
			pwfxDevice = Marshal.AllocCoTaskMem(Marshal.SizeOf(df))
			pAudioClient.GetMixFormat(pwfxDevice)

			Dim numSmxOutputs As UInt32
			Dim audioFrequency, bitsPerSample, audioChannels As Integer

			df = CType(Marshal.PtrToStructure(pwfxDevice, GetType(SmxTypes.WAVEFORMATEX)), SmxTypes.WAVEFORMATEX)

			' If the number of channels is greater than 1, each pair of channels is counted as one Smx device.
			' Otherwise the number of Smx devices equals the number of channels.
			' The Smx device name is held in the PKEY_Device_FriendlyName property key.
			' The Smx device ID is unique and that obtained from the IMMDevice Id property.
			If df.nChannels > 1 Then
				' Visual Basic / gives a Double, and CUInt rounds half to even. So 2→1, 3→2,
				' 5→2, 6→3.
				numSmxOutputs = CUInt(df.nChannels / 2)
			Else
				' One channel gives one Smx device, and zero channels gives zero.
				numSmxOutputs = df.nChannels
			End If

			' Get the remaining data from the device format.
			audioFrequency = CInt(df.nSamplesPerSec)
			bitsPerSample = df.wBitsPerSample
			audioChannels = df.nChannels

			pDevice.OpenPropertyStore(COM.StorageAccessMode.STGM_READ, pPropertyStore)
			Dim pk = New COM.PropertyKey(COM.PropertyKeys.PKEY_Device_FriendlyName, 14)
			pPropertyStore.GetValue(pk, pPropVariant)
			pDevice.GetId(pwszID)

			Dim deviceId As String = Marshal.PtrToStringUni(pwszID)
			Dim deviceName As String = Marshal.PtrToStringUni(pPropVariant.pointerValue)

#Region "Get Smx Wave Driver ID"

			' Default-device lookups pass Nothing for the property set, so they never get a
			' wave ID.
			If WaveDeviceIdsEnabled AndAlso pKsPropertySet IsNot Nothing Then
				Dim dsInstancePtr As IntPtr
				Dim propertyBuffer As IntPtr
				Try

					' Use the KSProperty of the DirectSound driver to obtain the wave driver ID.
					Dim dsPropertyKey = New COM.PropertyKey(MediaFoundation.Guids.PKEY_AudioEndpoint_GUID, 4)
					Dim dsDeviceDescriptionData As New SmxTypes.DSPROPERTY_DIRECTSOUNDDEVICE_DESCRIPTION_DATA
					pPropertyStore.GetValue(dsPropertyKey, pPropVariant)
					' Guid.Parse throws when the endpoint GUID is absent or malformed. The
					' Catch then leaves waveDeviceId at -1.
					dsDeviceDescriptionData.DeviceId = System.Guid.Parse(Marshal.PtrToStringAuto(pPropVariant.pointerValue))
					dsInstancePtr = Marshal.AllocHGlobal(Marshal.SizeOf(dsDeviceDescriptionData))
					Marshal.StructureToPtr(dsDeviceDescriptionData, dsInstancePtr, True)
					' Get the buffer size.
					Dim propertySize As Integer
					' This first call only reports the required buffer size in propertySize.
					' Its return code is not checked.
					pKsPropertySet.Get(MediaFoundation.Guids.DSPROPSETID_DirectSoundDevice, 6,
					                   IntPtr.Zero,
					                   0,
					                   dsInstancePtr,
					                   Marshal.SizeOf(dsDeviceDescriptionData),
					                   propertySize)
					propertyBuffer = Marshal.AllocHGlobal(propertySize)
					Marshal.StructureToPtr(dsDeviceDescriptionData, propertyBuffer, True)
					Marshal.ThrowExceptionForHR(pKsPropertySet.Get(MediaFoundation.Guids.DSPROPSETID_DirectSoundDevice, 6,
					                                        IntPtr.Zero,
					                                        0,
					                                        propertyBuffer,
					                                        propertySize,
					                                        propertySize))
					dsDeviceDescriptionData = CType(Marshal.PtrToStructure(propertyBuffer, GetType(SmxTypes.DSPROPERTY_DIRECTSOUNDDEVICE_DESCRIPTION_DATA)),
					                                SmxTypes.DSPROPERTY_DIRECTSOUNDDEVICE_DESCRIPTION_DATA)

					' If any step fails, this line is skipped and -1 is kept.
					waveDeviceId = CInt(dsDeviceDescriptionData.WaveDeviceId)

				Catch ex As Exception
					___BRDebug.AppendException2(ex)
				Finally
					' FreeHGlobal ignores IntPtr.Zero, so freeing both is harmless when an
					' allocation never happened.
					Marshal.FreeHGlobal(dsInstancePtr)
					Marshal.FreeHGlobal(propertyBuffer)
				End Try
			End If

#End Region

			' PtrToStringUni returns Nothing for a zero pointer, so Trim then throws. The
			' Catch below returns Nothing and the device is skipped. CShort throws for IDs
			' above 32767.
			deviceInfo = New SmxDeviceInfo(deviceId.Trim, deviceName.Trim, deviceType, numSmxOutputs, index, CShort(waveDeviceId))
			deviceInfo.SetFormat(New SmxAudioFormat(audioFrequency,
			                                        bitsPerSample,
			                                        CType(audioChannels, SmxTypes.SmxChannelsEnum)))
			___BRDebug.Append2(___BRDebug.DebugMode, $"Found '{deviceInfo.Name}', {audioFrequency}Hz, {deviceType.ToString()}")

		Catch ex As Exception
			' Every failure is logged and swallowed. Callers treat the Nothing result as "skip
			' this device".
			___BRDebug.AppendException2(ex)
		Finally
			' FreeCoTaskMem ignores IntPtr.Zero, so this is harmless when the ID or format was
			' never obtained.
			Marshal.FreeCoTaskMem(pwfxDevice)
			Marshal.FreeCoTaskMem(pwszID)
			SmxMethods.FinalReleaseComObject(pAudioClient, "client")
			SmxMethods.FinalReleaseComObject(pPropertyStore, "propStore")
			___BRDebug.ExitMethod()
		End Try

#End Region

		Return deviceInfo
	End Function


	' This delegate wraps the DllGetClassObject function exported by the dsound library.
	<UnmanagedFunctionPointerAttribute(CallingConvention.StdCall)>
	Private Delegate Function DllGetClassObjectDelegate(
	<[In](), MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPStruct)> guid As Guid,
	<[In](), MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPStruct)> iid As Guid,
	<Out(), MarshalAs(UnmanagedType.IUnknown)> ByRef obj As Object) As Integer

End Class
