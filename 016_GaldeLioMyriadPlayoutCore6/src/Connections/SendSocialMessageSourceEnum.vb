Namespace Connections

    ''' <summary>
    ''' Where a social media message handed on to the connections came from.
    ''' </summary>
    Public Enum SendSocialMessageSourceEnum
        QAE = 0
    End Enum

End Namespace
