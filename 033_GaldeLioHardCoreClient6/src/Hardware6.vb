Option Explicit On

Imports System.IO
Imports GaldeLio.Common6
Imports Microsoft.Win32
Imports System.Windows.Forms

Public NotInheritable Class Hardware6

#Region "Public Constants"

	Friend Const POSFACTOR As Single = 16383.75

	Public Const InvalidClientHandle As UInt32 = 666666

	Public Const MaxDevices As Integer = 1000						' maximum number of devices we can cope with...
	Public Const MaxBmcmDevices As Integer = 10
	Public Const MaxLines As Integer = 100							' maximum number of lines we can cope with...
	Public Const MaxClients As Integer = 256						' not likely as it's used for looping with a byte variable
	Public Const ConfigFilename As String = "HardwareService5.xml"
	Public Const HardwareServiceName As String = "GaldeLio Hardware Service v5"

	Public Const DefaultHttpPort As Integer = 9180					' v5 = 9180, upnp = 2180
	Public Const RegistryKey As String = "SOFTWARE\GaldeLio\HardwareService v5"
	Public Const CommandTerminator As String = "|"
	Public Const PacketTerminator As String = vbCr					' just to make it easier to read

	Public Const DefaultAeqPort As Integer = 2001
	Public Const AeqCommand As String = "AEQ_RUN:"					' prefix for commands to the AEQ
	Public Const AeqAck As String = "AEQ_ACK:"						' prefix for acks from the AEQ

	Public Shared ReadOnly Property ProfilePath(ByVal ProfileName As Object) As String
		Get
			___BRDebug.EnterMethod()
			' ProfileName is joined as text under the common application data folder; a Nothing
			' name yields a path ending at the Profiles folder itself.
			Dim result As String = CStr(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\GaldeLio\Profiles\" & ProfileName)
			Dim message As String = "Profile path is " & result
			___BRDebug.ExitMethod(message)
			Return result
		End Get
	End Property
#End Region

#Region "Functions"

	''' <summary>
	''' Clamps a port into the 0 to 65535 range and returns it, leaving Value unchanged despite
	''' ByRef: 70000 gives 65535, -5 gives 0.
	''' </summary>
	Friend Shared Function TCPPortRange(ByRef Value As Integer) As Integer

		If Value < 0 Then
			Return 0
		End If

		If Value > 65535 Then
			Return 65535

		Else
			Return Value
		End If
	End Function

	Public Shared Sub InitDebug(ByVal customFilePart As String)
		' The full argument list is passed, so its first item is the program path rather than a
		' user option.
		___BRDebug.InitDebug(customFilePart, Environment.GetCommandLineArgs.ToList)
	End Sub

#End Region

End Class
