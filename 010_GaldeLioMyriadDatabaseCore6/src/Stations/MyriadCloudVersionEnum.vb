' Cloud release stages, with Unknown 0 for any unset value.
Namespace Stations
Public Enum MyriadCloudVersionEnum
    Unknown = 0
    Alpha = 1
    Beta = 2
    Production = 3
End Enum
End Namespace
