' Defines the callbacks a client receives for event batches, service termination and configuration
' changes, plus a three-state availability enum.
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Asio

Public Interface IHardwareCallback
    Sub HardwareEvents(ClientKey As String, Events As List(Of HardwareEvent))
    Sub ServiceTerminating()
    Sub HardwareConfigurationChanged(NewConfig As List(Of HardwareDeviceInformation))
End Interface


Public Enum AvailabilityEnum
    Disabled
    Enabled
    Missing
End Enum
