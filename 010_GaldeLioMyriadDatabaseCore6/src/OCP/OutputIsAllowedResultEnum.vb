' Values below 1 mean not allowed, and 1 and 2 mean allowed.
Namespace OCP
    Public Enum OutputIsAllowedResultEnum
        NotAllowedTooMany = -1
        NotAllowed = 0
        AllowedButRestricted = 1
        Allowed = 2
    End Enum
End Namespace
