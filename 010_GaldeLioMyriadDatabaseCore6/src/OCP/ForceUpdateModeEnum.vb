' Numeric update force modes, where None is zero and UserForced is 3.
Namespace OCP
    Public Enum ForceUpdateModeEnum
        None = 0
        NoForce = 1
        Force = 2
        UserForced = 3
    End Enum
End Namespace
