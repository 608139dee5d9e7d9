Namespace Credentials
''' <summary>
''' Unknown (0) is what an unset value holds; the other values are explicit and far apart.
''' </summary>
Public Enum CredentialTypeEnum
    Unknown = 0
    
    'Agent Id+Username+Password (AgentComm user)
    ILM = 1001

    ' key_id+secret (AgentComm)
    PromoOnly = 1011

End Enum

End Namespace
