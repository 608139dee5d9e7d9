' Ways a string can be encoded, from None (0) to JSON (3).
Namespace Ocp

    Public Enum OcpStringEncodingEnum
        None
        URL
        XML
        JSON
    End Enum

End Namespace
