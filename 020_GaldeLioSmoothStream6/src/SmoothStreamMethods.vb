Imports System.Text.RegularExpressions
Imports System.Xml.Serialization
Imports GaldeLio.Common6
Imports GaldeLio.Multimedia6
Imports GaldeLio.Smx6
Imports NAudio.Wave

''' <summary>
''' Device lookups and legacy number conversions over the SMX render and capture device lists. A
''' render UID is "&lt;SMX Id&gt;|&lt;sub index&gt;", and a legacy number is 1000 + Index * 100
''' + sub index.
''' </summary>
Public Module SmoothStreamMethods

    ''' <summary>
    ''' wrapper to InitialiseLibrary in Smx. This just need to go at the very start of the application so that SMX is correctly setup
    ''' Without a sample rate the library runs at the suite's default, 44.1 kHz.
    ''' </summary>
    Public Sub InitialiseSmxLibrary(debugMode As SmoothStreamSettings.SmoothStreamDebugMode, Optional sampleRate As UInteger = DEFAULT_SAMPLERATE)
        Smx.InitialiseLibrary(CType(debugMode, DebugMode), sampleRate)
    End Sub

    ''' <summary>
    ''' wrapper to terminate the SMX library in SmoothStream. Need to ensure this invoked explicitly by programs using SmoothStream
    ''' </summary>
    ''' <remarks>Need to invoke this from the when the app using SmoothStream closes, otherwise a smartdevices runaway thread gets stuck. (We think).</remarks>
    Public Sub TerminateSmxLibrary()
        Smx.TerminateLibrary()
    End Sub

    Public Function GetAudioPlayerDeviceNameByUid(deviceUid As String, cropLongNames As Boolean) As String
        ' A blank UID returns an empty name without reading the device list.
        If String.IsNullOrWhiteSpace(deviceUid) Then Return ""
        Dim fields = deviceUid.Split("|"c)
        ' A missing sub field means output pair 0. Val reads only the leading numeric part, so
        ' a non-numeric field gives 0.
        Dim subIndex = If(fields.Count > 1, CInt(Val(fields(1))), 0)
        Return GetAudioPlayerDeviceNameById(fields(0), subIndex, cropLongNames)
    End Function

    ''' <summary>
    ''' Returns a speaking device Name
    ''' </summary>
    Public Function GetAudioPlayerDeviceNameById(deviceId As String, subIndex As Short, cropLongNames As Boolean) As String

        EnterMethod2()

        ' Now work out which device to use
        Dim sdi = Smx6.SmxDeviceEnumerator.RenderDevices.FirstOrDefault(Function(d) d.Id.Equals(deviceId))

        If sdi Is Nothing Then
            Dim result = "<Unknown (" & deviceId.ToString() & ":" & subIndex.ToString & ")>"
            ExitMethod2(DebugMode.All, $"Couldn't get Device {result}")
            Return result
        Else

            Dim device = sdi.Name
            ' Native names can carry a null terminator followed by leftover characters, so the
            ' text from the embedded null onward is dropped.
            If device.IndexOf(vbNullChar, StringComparison.Ordinal) > 0 Then
                device = device.Substring(0, device.IndexOf(vbNullChar, StringComparison.Ordinal))
            End If
            If device = "" Then device = "<Unknown Device>"

            ' Only multi-output devices get the pair suffix and the crop. A name longer than
            ' 35 characters becomes 32 characters plus "...", which is 35 in total. Sub index
            ' 1 adds " - Outputs 3+4".
            If sdi.SmxOutputCount > 1 Then
                ' The Get Devices stuff doesn't give us back the outputs, unless the device only has one output
                If cropLongNames And device.Length > 35 Then device = device.Substring(0, 32) & "..."
                device &= " - Outputs " & ((subIndex * 2) + 1) & "+" & ((subIndex * 2) + 2)
            End If

            ExitMethod2(DebugMode.All, $"{device}")
            Return device
        End If

    End Function

    ''' <summary>
    ''' Returns a render device Name
    ''' </summary>
    ''' <param name="index"></param>
    Public Function GetAudioPlayerDeviceNameByIndex(index As Integer, subIndex As Short, cropLongNames As Boolean) As String

        ' Same as GetAudioPlayerDeviceNameById, but the device is matched on its Index instead
        ' of its Id.
        EnterMethod2()

        ' Now work out which device to use

        Dim sdi = Smx6.SmxDeviceEnumerator.RenderDevices.FirstOrDefault(Function(d) d.Index.Equals(index))

        If sdi Is Nothing Then
            Dim result = "<Unknown (" & index.ToString() & ":" & subIndex.ToString & ")>"
            ExitMethod2(DebugMode.All, $"Couldn't get Device {result}")
            Return result
        Else

            Dim device = sdi.Name
            If device.IndexOf(vbNullChar, StringComparison.Ordinal) > 0 Then
                device = device.Substring(0, device.IndexOf(vbNullChar, StringComparison.Ordinal))
            End If
            If device = "" Then device = "<Unknown Device>"

            If sdi.SmxOutputCount > 1 Then
                ' The Get Devices stuff doesn't give us back the outputs, unless the device only has one output
                If cropLongNames And device.Length > 35 Then device = device.Substring(0, 32) & "..."
                device &= " - Outputs " & ((subIndex * 2) + 1) & "+" & ((subIndex * 2) + 2)
            End If

            ExitMethod2(DebugMode.All, $"{device}")
            Return device
        End If

    End Function

    ''' <summary>
    ''' Gets all the physical devices, and returns them as a list of PlayerDeviceInfo as needed by a combo box
    ''' </summary>
    ''' <param name="deviceType"></param>
    Public Function GetAllPlaybackDevices(deviceType As MediaDeviceTypeEnum) As List(Of PlayerDeviceInfo)
        ' Only audio devices are listed. Any other device type returns an empty list.
        Dim result As New List(Of PlayerDeviceInfo)

        Select Case deviceType

            Case MediaDeviceTypeEnum.Audio

                For Each device In SmxDeviceEnumerator.RenderDevices

                    If device.SmxOutputCount > 1 Then
                        ' add separate entries for each output pair. EG Twin Turbine cards
                        Dim outputs = device.SmxOutputCount
                        For i = 0 To outputs - 1
                            ' One entry per output pair, with legacy number 1000 + Index * 100
                            ' + pair. Device index 3, pair 2 gives 1302. The pair must stay
                            ' below 100 or the number decodes to the wrong device.
                            result.Add(New PlayerDeviceInfo(MediaDeviceTypeEnum.Audio, device, i, GetAudioPlayerDeviceNameById(device.Id, i, True), 1000 + device.Index * 100 + i))
                        Next
                    Else
                        ' add just one
                        result.Add(New PlayerDeviceInfo(MediaDeviceTypeEnum.Audio, device, 0, GetAudioPlayerDeviceNameById(device.Id, 0, True), 1000 + device.Index * 100))
                    End If
                Next

        End Select
        Return result
    End Function

    ''' <summary>
    ''' Encodes the specified number to a string, that can be stored to allow us to reconnect to the same device next time the program runs. Sort of like serialising an int, but specifically an int relating
    ''' to the index of a SMX render device plus the subdevice. If the value is less than 1000, then it assumed we are talking about the first 16 channels (ie physical outputs 1-16). Values above 1000
    ''' are 18+ player outputs, in groups of 100 - eg 1008 is the second pair of the 3rd set of 8. 2004 would be the first 4 outputs of the 20th device
    ''' </summary>
    Public Function GetSMXRenderDeviceUidFromId(deviceId As Integer) As String

        ' Decodes a legacy number. 1302 gives index (1302 - 1000) \ 100 = 3 and sub 1302 Mod
        ' 100 = 2, so the result is "<Id>|2". Values below 1000 are used directly as the
        ' index, with sub 0.
        Dim subId = If(deviceId >= 1000, deviceId Mod 100, 0)

        If deviceId >= 1000 Then
            deviceId = (deviceId - 1000) \ 100
        End If

        Dim device = SmxDeviceEnumerator.RenderDevices.Where(Function(d) d.Index = deviceId).FirstOrDefault()?.Id
        ' An index with no matching device returns an empty string.
        If String.IsNullOrWhiteSpace(device) Then
            Return ""
        Else
            Return device & "|" & ToInvariantString(subId)
        End If
    End Function

    ''' <summary>
    ''' Gets the SMX Device def from a UID. This should now be the preferred way to retrieve devcies. Will fail on legacy app-specific IDs (unless we expand this to look for legacy regitry keys etc)
    ''' </summary>
    Public Function GetSMXRenderDeviceIdFromUid(deviceUid As String) As Integer

        If String.IsNullOrWhiteSpace(deviceUid) Then Return -1
        Dim fields = deviceUid.Split("|"c)

        Dim dev = SmxDeviceEnumerator.RenderDevices.Where(Function(d) d.Id.Equals(fields(0))).FirstOrDefault()
        ' The sub field is a string, and VB's + turns it into a number before adding, so index
        ' 3 with "<Id>|2" gives 1302. A non-numeric sub field raises a cast exception. An
        ' unknown device or a blank UID gives -1.
        Return If(dev Is Nothing, -1, (1000 + dev.Index * 100) + (If(fields.Count > 1, fields(1).ToLowerInvariant(), "0")))

    End Function

    ''' <summary>
    ''' Encodes the specified number to a string, that can be stored to allow us to reconnect to the same device next time the program runs. Sort of like serialising an int, but specifically an int relating
    ''' to the index of a SMX device.
    ''' </summary>
    Public Function GetSMXCaptureDeviceUidFromId(deviceId As Integer) As String
        ' Capture UIDs always end in "|0". An index with no match yields just "|0", because
        ' concatenating Nothing gives an empty string.
        Return SmxDeviceEnumerator.CaptureDevices.Where(Function(d) d.Index = deviceId).FirstOrDefault()?.Id & "|0"
    End Function

    ''' <summary>
    ''' Deprecated. Use GetWaveInDeviceIdFromCaptureUid or GetWaveInDeviceIndexFromCaptureUid to determine what this really is
    ''' </summary>
    <Obsolete("This method was not well consumed, so has been replaced by GetWaveInDeviceIdFromCaptureUid and GetWaveInDeviceIndexFromCaptureUid")>
    Public Function GetSMXCaptureDeviceIdFromUid(deviceUId As String) As Integer
        ' Returns the SMX Index, not the wave device id.
        Return GetWaveInDeviceIndexFromCaptureUid(deviceUId)
    End Function

    ''' <summary>
    ''' Returns the ID of a capture device, based on its UID
    ''' </summary>
    ''' <param name="deviceUId">UID to match, in the "SMX ID|0" format</param>
    Public Function GetWaveInDeviceIdFromCaptureUid(deviceUId As String) As Integer
        If String.IsNullOrWhiteSpace(deviceUId) Then Return -1
        Dim fields = deviceUId.Split("|"c)
        Dim smxDevice = Smx6.SmxDeviceEnumerator.CaptureDevices.Where(Function(d) d.Id.Equals(fields(0))).FirstOrDefault()
        ' Only the Id field is used, and any sub field is ignored. Returns -1 when the UID is
        ' blank or unknown.
        Return If(smxDevice Is Nothing, -1, smxDevice.WaveDeviceId)
    End Function

    ''' <summary>
    ''' Returns the Index of a capture device, based on its UID
    ''' </summary>
    ''' <param name="deviceUId">UID to match, in the "SMX ID|0" format</param>
    Public Function GetWaveInDeviceIndexFromCaptureUid(deviceUId As String) As Integer
        If String.IsNullOrWhiteSpace(deviceUId) Then Return -1
        Dim fields = deviceUId.Split("|"c)
        Dim smxDevice = Smx6.SmxDeviceEnumerator.CaptureDevices.Where(Function(d) d.Id.Equals(fields(0))).FirstOrDefault()
        ' Returns the SMX enumeration Index, which can differ from WaveDeviceId. Returns -1
        ' when the UID is blank or unknown.
        Return If(smxDevice Is Nothing, -1, smxDevice.Index)
    End Function

End Module

''' <summary>
''' One selectable output pair of a device. The UID and legacy number both identify it across
''' runs, while the name is for display only.
''' </summary>
Public Structure PlayerDeviceInfo

    ''' <summary>
    ''' The type of device this represents
    ''' </summary>
    Public Property Type As MediaDeviceTypeEnum

    ''' <summary>
    ''' The SMX device that it related to
    ''' </summary>
    Public Property DeviceInfo As Smx6.SmxDeviceInfo

    ''' <summary>
    ''' Device UID. Consists of SMX UID and sub index separated by a bar (|)
    ''' </summary>
    Public Property DeviceUid As String

    ''' <summary>
    ''' The max number of output pairs support by this device
    ''' </summary>
    Public Property SubIndex As Short

    ''' <summary>
    ''' A name cooked up for the output pair (UI display purposes only)
    ''' </summary>
    Public Property Name As String

    ''' <summary>
    ''' Issued to newly defined devices. Represents how we used to store device index. Legacy apps store this in their DB or control files, so to upgrade we need to be able to crosswalk.
    ''' </summary>
    Public Property LegacyDeviceNumber As Integer

    Public Sub New(deviceType As MediaDeviceTypeEnum, device As Smx6.SmxDeviceInfo, subIndex As Short, name As String, legacyDeviceNumber As Integer)
        ' Needs to be an explicit call as in the non-new, we need to make sure the structure is cleared before the other fields are set
        Me.New()
        Me.Type = deviceType
        ' Built in the same "<Id>|<sub>" form that the UID parsers split on "|", with the sub
        ' index in invariant form.
        Me.DeviceUid = device.Id & "|" & ToInvariantString(subIndex)
        Me.DeviceInfo = device
        Me.SubIndex = subIndex
        Me.Name = name
        Me.LegacyDeviceNumber = legacyDeviceNumber
    End Sub

End Structure
