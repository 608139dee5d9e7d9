''' <summary>
''' Disabled is 0, so an unset device type reads as Disabled.
''' </summary>
Public Enum HardwareDeviceTypeEnum

    Disabled
    Joystick
    AdvantechDAQNavi
    RS232
    VirtualNetwork
    BmcmUsbPio
    KMTronic
    BrSwitcher
    AeqReceiveGpo
    AeqSendGpi
    XKeys

End Enum
