''' <summary>
''' Unknown is 0, the default, so an unset value reads as neither Yes nor No.
''' </summary>
Public Enum ContentExistsEnum
    Unknown = 0
    No = -1
    Yes = 10

    ' Members the callers use, numbered on from the ones above.
    Both = 11
    Confirmed = 12
    DoesNotExist = 13
    Exists = 14
    ExistsTrue = 15
    Found = 16
    MediaFile = 17
    NA = 18
    [New] = 19
    NoContent = 20
    NotChecked = 21
    NotYetChecked = 22
    PermissionsDenied = 23
    Present = 24
    [True] = 25
    True_Normal = 26
    True_SlowRead = 27
    Unchecked = 28
    UnknownError = 29
    ValueNotSet = 30

End Enum
