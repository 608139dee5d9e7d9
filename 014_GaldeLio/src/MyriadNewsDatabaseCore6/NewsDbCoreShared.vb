Imports GaldeLio.Common6

Namespace MyriadNewsDatabaseCore6

''' <summary>
''' Shared helpers of the news database core: debug set-up and the text helpers the news sources'
''' field rules use.
''' </summary>
Partial Public Class NewsDbCoreShared

    Public Shared Sub SetDebugMode(config As DebugConfig)
        If config Is Nothing Then Exit Sub
        ___BRDebug.InitDebug(config, True)
        ___BRDebug.Append("News Database Core Initialised", DebugMode.News, DebugIndent.None)
    End Sub

    ''' <summary>
    ''' Turns a field setting as the user enters it into the text it stands for: a code of two hex
    ''' digits in braces is that character, as the suite writes special characters in settings
    ''' (ReplaceTypographics2), so "{0D}{0A}" is a line break. Nothing gives "".
    ''' </summary>
    Public Shared Function ProcessTextFieldChars(rawValue As String) As String
        If rawValue Is Nothing Then Return ""
        Return Text.RegularExpressions.Regex.Replace(rawValue, "\{([0-9A-Fa-f]{2})\}",
                                                     Function(m) ChrW(Convert.ToInt32(m.Groups(1).Value, 16)).ToString)
    End Function

    ''' <summary>
    ''' Pads value on the right with padChar, or cuts it, to exactly length characters.
    ''' </summary>
    Public Shared Function MakeLength(value As String, length As Integer, padChar As Char) As String
        value = If(value, "")
        If length <= 0 Then Return ""
        If value.Length >= length Then Return value.Substring(0, length)
        Return value.PadRight(length, If(padChar = Nothing, " "c, padChar))
    End Function

End Class

End Namespace
