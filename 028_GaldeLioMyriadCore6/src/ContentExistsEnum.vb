''' <summary>
''' Unknown is 0, the default, so an unset value reads as neither Yes nor No.
''' </summary>
Public Enum ContentExistsEnum
    Unknown = 0
    No = -1
    Yes = 10

    ' Members the callers use, numbered on from the ones above; MediaItem sets Exists and
    ' DoesNotExist where other callers read Yes, True and No, so those stand for the same values.
    Both = 11
    Confirmed = 12
    DoesNotExist = No
    Exists = Yes
    ExistsTrue = 15
    Found = Yes
    MediaFile = 17
    NA = 18
    [New] = 19
    NoContent = 20
    NotChecked = 21
    NotYetChecked = 22
    PermissionsDenied = 23
    Present = 24
    [True] = Yes
    True_Normal = 26
    True_SlowRead = 27
    Unchecked = 28
    UnknownError = 29
    ValueNotSet = 30

End Enum
