' Shared fixed values for OCP code: a default output text template, a separator string, a refresh
' interval and a tags file name.
Namespace OCP

Public Class OcpConstants

    ''' <summary>
    ''' Two bracketed sections keyed on item type: Song items show title, artists and notes, and any
    ''' other type shows the title only.
    ''' </summary>
    Public Const DEF_TEXT_FORMAT As String = "[(<OCP_NOW_ITEMTYPE>=Song)<OCP_NOW_ITEMTITLE> by <OCP_NOW_ARTISTNAMES>...<OCP_NOW_NOTES>]" & "[(<OCP_NOW_ITEMTYPE>!=Song)<OCP_NOW_ITEMTITLE>]"
    Public Const ALT_STRINGS_SEP As String = "##:7®@!"
    Public Const OCP_UPDATE_OUTPUTS_INTERVAL As Single = 1.5F
    Public Const PLACER As String = "###"
    Public Const TAGS_FILENAME As String = "MyriadOCPv6Tags"

End Class

End Namespace
