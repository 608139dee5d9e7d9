''' <summary>
''' Two contracts for HTTP clients of the hardware service: IHardcoreSRHub holds the calls a client
''' makes, each wrapping its outcome in Common6.ObjectResult, and IHardwareCallbackHttp carries
''' events, configuration changes and a termination notice. Five calls name the client by a
''' clientReference string and PingHttp by a UInteger handle, while GetDevices, GetLines and
''' GetDeviceState take no client at all.
''' </summary>
Public Interface IHardcoreSRHub

    Function UnregisterHttp(ByVal clientReference As String) As Common6.ObjectResult(Of HardwareReturnCodeEnum)
    Function SubscribeToDevice(ByVal clientReference As String, ByVal deviceReference As Integer) As Common6.ObjectResult(Of HardwareReturnCodeEnum)
    Function UnsubscribeFromDevice(ByVal clientReference As String, ByVal deviceReference As Integer) As Common6.ObjectResult(Of HardwareReturnCodeEnum)

    ''' <summary>
    ''' Returns a ClientRegistrationResult rather than a bare return code, and the caller supplies
    ''' its own connection reference along with the key, client id key and IP.
    ''' </summary>
    Function RegisterHttp(ByVal RegistrationKey As String,
                          ByVal YourConnectionReference As String,
                          ByVal sClientIdKey As String, ByVal ip As String) As Common6.ObjectResult(Of ClientRegistrationResult)

    ''' <summary>
    ''' pulseDuration is part of every call, whatever newState is.
    ''' </summary>
    Function WriteLineState(ByVal clientReference As String, ByVal deviceReference As Integer, ByVal lineIndex As Integer, ByVal newState As HardwareLineStateEnum, ByVal pulseDuration As TimeSpan) As Common6.ObjectResult(Of HardwareReturnCodeEnum)
    Function GetDevices() As Common6.ObjectResult(Of System.Collections.Generic.List(Of HardwareDeviceInformation))

    Function GetLines(deviceReference As Integer) As Common6.ObjectResult(Of System.Collections.Generic.List(Of HardwareLineInformation))
    Function ReadLineState(ByVal clientReference As String, deviceReference As Integer, ByVal lineIndex As Integer) As Common6.ObjectResult(Of HardwareLineStateEnum)

    Function GetDeviceState(deviceReference As Integer) As Common6.ObjectResult(Of System.Collections.Generic.List(Of HardwareEvent))
    Function PingHttp(ByVal clientHandle As UInteger) As Common6.ObjectResult(Of HardwareReturnCodeEnum)

End Interface

''' <summary>
''' HardwareConfigurationChanged uses the same device list type that GetDevices returns.
''' </summary>
Public Interface IHardwareCallbackHttp

    Sub HardwareEvents(ByVal ClientKey As String, ByVal Events As System.Collections.Generic.List(Of HardwareEvent))

    Sub ServiceTerminating()
    Sub HardwareConfigurationChanged(devices As List(Of HardwareDeviceInformation))
End Interface
