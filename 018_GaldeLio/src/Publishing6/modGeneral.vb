' Collects general-purpose helpers used across the program: shared registry key paths, folder
' names and Win32 constants, string helpers, numeric and date clamping, rounding and formatting,
' list batching and shuffling, subnet arithmetic and a time-limited SQL Server connection open.
' AddStringSection2 and GetStringSection2 form a pair that writes and reads name="value" sections
' within one line of text. ReplaceTypographics2 and RestoreTypographics2 form a second pair that
' escapes and unescapes characters that would break that layout, so both sides must use the same
' separators and typograph setting for values to round-trip. Most other members are stateless and
' independent of each other.
Imports System.Globalization
Imports System.Net
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports System.Text
Imports System.Text.RegularExpressions

Namespace Global.GaldeLio.Common6
    ''' <summary>
    ''' As a Module, every member is shared and reachable without qualification, and the Extension
    ''' attributes below are only permitted because the functions live in a module.
    ''' </summary>
    Public Module ModGeneral

        ''' <summary>
        ''' NB: Do not use! Only added to prevent compile failures in older project files
        ''' </summary>
        ''' <remarks></remarks>
        <Obsolete("Use XCEED_KEY43", True)>
        Friend Const XCEED_KEY As String = "XCEED-LICENSE-KEY-36" '2013-01-03 Old Global Key

        ''' <summary>
        ''' NB: Do not use! Only added to prevent compile failures in older project files
        ''' </summary>
        ''' <remarks></remarks>
        <Obsolete("Use XCEED_KEY43", True)>
        Friend Const XCEED_KEY37 As String = "XCEED-LICENSE-KEY-37" '2013-02-12 Old Global Key

        ''' <summary>
        ''' NB: Do not use! Only added to prevent compile failures in older project files
        ''' </summary>
        ''' <remarks></remarks>
        <Obsolete("Use XCEED_KEY47", True)>
        Friend Const XCEED_KEY38 As String = "XCEED-LICENSE-KEY-38" '2013-02-20 Old Global Key

        ''' <summary>
        ''' NB: Do not use! Only added to prevent compile failures in older project files
        ''' </summary>
        ''' <remarks></remarks>
        <Obsolete("Use XCEED_KEY43", True)>
        Friend Const XCEED_KEY40 As String = "XCEED-LICENSE-KEY-40" '2013-04-16 Old Global Key

        ''' <summary>
        ''' Legacy for current older projects
        ''' </summary>
        ''' <remarks></remarks>
        <Obsolete("Use XCEED_KEY47", False)>
        Friend Const XCEED_KEY43 As String = "XCEED-LICENSE-KEY-43" '2014-03-25 Old Global Key

        ''' <summary>
        ''' Faulty, this key is based off the wrong next key and will not license correctly
        ''' </summary>
        ''' <remarks></remarks>
        <Obsolete("Faulty, use XCEED_KEY47 or rollback to XCEED_KEY43", False)>
        Friend Const XCEED_KEY44 As String = "XCEED-LICENSE-KEY-44" '2014-06-04 Old Global Key

        ''' <summary>
        ''' Legacy for current older projects
        ''' </summary>
        ''' <remarks></remarks>
        <Obsolete("Use XCEED_KEY47", False)>
        Friend Const XCEED_KEY45 As String = "XCEED-LICENSE-KEY-45" '2014-06-04 Old Global Key

        ''' <summary>
        ''' Legacy for current older projects
        ''' </summary>
        ''' <remarks></remarks>
        <Obsolete("Use XCEED_KEY47", False)>
        Friend Const XCEED_KEY46 As String = "XCEED-LICENSE-KEY-46" '2015-01-19 Old Global Key
        Friend Const XCEED_KEY47 As String = "XCEED-LICENSE-KEY-47" '2015-02-19 Old Global Key
        Friend Const XCEED_KEY50 As String = "XCEED-LICENSE-KEY-50" '2017-08-11 Old Global Key


        ' Windows API
        Public Const WM_HSCROLL As Integer = 276
        ''' <summary>
        ''' WM_USER (0x400) is the first message number Win32 leaves free for private window-class
        ''' messages; SB_LEFT is the scroll request code passed as wParam with WM_HSCROLL to move a
        ''' scroll bar to its far left.
        ''' </summary>
        Public Const WM_USER As Integer = &H400
        Public Const SB_LEFT As Integer = 6

        ' Locations of the shared folder
        Public Const PATH_LEGACY_PRINOVIK_SHARED As String = "P Squared Shared"
        ''' <summary>
        ''' These folder names are relative, with no drive or root, so callers must combine them
        ''' with a base folder before use.
        ''' </summary>
        Public Const PATH_LEGACY_PRINOVIK_SHARED_EMAIL = "P Squared Shared\Email Stub"
        Public Const PATH_LEGACY_PRINOVIK_SHARED_AUDIOCOPIER = "P Squared Shared\Audio Copier"
        Public Const PATH_LEGACY_PRINOVIK_SHARED_SUPPORTCREATOR = "P Squared Shared\Support File\Creator"
        Public Const PATH_LEGACY_PRINOVIK_SHARED_FACEBOOK As String = "P Squared Shared\Facebook Poster"
        Public Const FILENAME_LEGACY_PRINOVIK_FACEBOOKPOSTER_EXE As String = "PrinoVikPoster.exe"

        ''' <summary>
        ''' The current folder names below mirror the legacy set above one for one, including the
        ''' poster executable name, so each legacy entry has a matching current entry.
        ''' </summary>
        Public Const PATH_GALDELIO_SHARED As String = "GaldeLio Shared"
        Public Const PATH_GALDELIO_SHARED_EMAIL As String = "GaldeLio Shared\Email Stub"
        Public Const PATH_GALDELIO_SHARED_AUDIOCOPIER As String = "GaldeLio Shared\Audio Copier"
        Public Const PATH_GALDELIO_SHARED_SUPPORTCREATOR As String = "GaldeLio Shared\Support File\Creator"
        Public Const PATH_GALDELIO_SHARED_FACEBOOK As String = "GaldeLio Shared\Facebook Poster"
        Public Const FILENAME_GALDELIO_FACEBOOKPOSTER_EXE As String = "GaldeLioPoster.exe"

        ''' <summary>
        ''' Registry paths carry no hive prefix; the caller decides which root key, machine or user,
        ''' they are opened under.
        ''' </summary>
        Public Const APP_REG_BASE_KEY As String = "SOFTWARE\GaldeLio"
        Public Const APP_REG_SMOOTHSTREAM5_KEY As String = "SOFTWARE\GaldeLio\SmoothStream5"
        Public Const APP_REG_SMOOTHSTREAM6_KEY As String = "SOFTWARE\GaldeLio\SmoothStream6"

        ''' <summary>
        ''' APP_REG_LEGACY_BASE_KEY and APP_REG_PS_KEY hold the same path, so either name reaches
        ''' the same key.
        ''' </summary>
        Public Const APP_REG_LEGACY_BASE_KEY As String = "SOFTWARE\PrinoVik"
        Public Const APP_REG_PS_KEY As String = "SOFTWARE\PrinoVik"
        Public Const APP_REG_PS_SUPPORT_KEY As String = "SOFTWARE\PrinoVik\Support"
        Public Const APP_REG_PS_UTILS_KEY As String = "SOFTWARE\PrinoVik\Utils"
        Public Const APP_REG_PS_DIRECTORY_KEY As String = "SOFTWARE\PrinoVik\Directory"
        Public Const APP_REG_PS_LICENSE_BASEKEY As String = "SOFTWARE\PrinoVik\Licenses"
        ''' <summary>
        ''' APP_REG_PS_SUPPORTBLOCK names a registry value rather than a key, unlike the paths
        ''' above, and the next constant is the integer paired with it.
        ''' </summary>
        Public Const APP_REG_PS_SUPPORTBLOCK As String = "SupportBlockKey"

        Public Const APP_REG_PS_SUPPORTBLOCK_VALUE As Integer = 2369413

        ''' <summary>
        ''' Appends a plain "s" for every count except exactly 1, so 0 and negative counts are
        ''' plural too; Pluralise("min", 5) gives "mins", as GetNiceDurationString relies on.
        ''' Irregular plurals are not handled.
        ''' </summary>
        Public Function Pluralise(ByVal word As String, ByVal count As Integer) As String
            If count = 1 Then Return (word)
            Return (word & "s")
        End Function
        ''' <summary>
        ''' Returns the first count characters, or the whole string when it is already no longer
        ''' than count. A negative count on a non-empty string reaches Substring and raises
        ''' ArgumentOutOfRangeException, and a null string raises NullReferenceException, unlike the
        ''' VB Left function.
        ''' </summary>
        Public Function StringLeft(ByVal this As String, ByVal count As Integer) As String
            If this.Length > count Then Return this.Substring(0, count)
            Return this
        End Function
        ''' <summary>
        ''' startFrom is zero-based, unlike Mid; StringMiddle("abcdef", 2) gives "cdef", and a start
        ''' at or past the end gives "" instead of throwing. A negative start still throws in
        ''' Substring.
        ''' </summary>
        Public Function StringMiddle(ByVal this As String, ByVal startFrom As Integer) As String
            If startFrom < this.Length Then Return this.Substring(startFrom)
            Return ("")
        End Function
        ''' <summary>
        ''' The tail is cut with StringLeft, so a length running past the end is clamped:
        ''' StringMiddle("abcdef", 2, 3) gives "cde" and StringMiddle("abcdef", 4, 10) gives "ef".
        ''' </summary>
        Public Function StringMiddle(ByVal this As String, ByVal startFrom As Integer, ByVal length As Integer) As String
            If startFrom < this.Length Then Return StringLeft(this.Substring(startFrom), length)
            Return ("")
        End Function
        ''' <summary>
        ''' The ASCII encoder replaces every character outside 0–127 with "?", and pure ASCII bytes
        ''' decode identically as UTF-8, so the round trip matches the source only when all
        ''' characters are ASCII: "cafe" returns True, while the accented form becomes "caf?" and
        ''' returns False.
        ''' </summary>
        Public Function StringWillConvertToASCII(sourceString As String) As Boolean
            Dim convertedBackString As String = System.Text.Encoding.UTF8.GetString(System.Text.Encoding.ASCII.GetBytes(sourceString))
            If String.Compare(sourceString, convertedBackString) = 0 Then Return True

            Return False
        End Function
        ''' <summary>
        ''' Appends sectionName, the separator and the value wrapped in double quotes, putting
        ''' sectionSeparator in front only when the builder already holds text. From an empty
        ''' builder, ("Title", "Hi") then ("Len", "5") give Title="Hi" Len="5". ByRef lets a Nothing
        ''' builder be replaced by a new one the caller then sees. This overload appends value
        ''' exactly as given; escaping with ReplaceTypographics2 happens in the String overload
        ''' before it calls here. The result is always True.
        ''' </summary>
        Public Function AddStringSection2(ByRef sourceStringBuilder As System.Text.StringBuilder, ByVal sectionName As String, ByVal value As String, Optional ByVal separator As String = "=", Optional ByVal replaceTypographs As Boolean = False, Optional ByVal sectionSeparator As String = " ") As Boolean
            If sourceStringBuilder Is Nothing Then sourceStringBuilder = New StringBuilder

            With sourceStringBuilder
                If .Length > 0 Then .Append(sectionSeparator)
                .Append(sectionName)
                .Append(separator)
                .Append(Chr(34))
                .Append(value)
                .Append(Chr(34))
            End With

            Return True
        End Function
        ''' <summary>
        ''' Null source and value are treated as "", the value is escaped first when
        ''' replaceTypographs is set, and the work is delegated to the StringBuilder overload seeded
        ''' with the existing text, so the new section lands after any sections already present.
        ''' </summary>
        Public Function AddStringSection2(ByVal sourceString As String, ByVal sectionName As String, ByVal value As String, Optional ByVal separator As String = "=", Optional ByVal replaceTypographs As Boolean = False, Optional ByVal sectionSeparator As String = " ") As String
            If sourceString Is Nothing Then sourceString = ""
            If value Is Nothing Then value = ""
            If replaceTypographs Then value = ReplaceTypographics2(value)
            Dim retBuilder As New System.Text.StringBuilder(sourceString)
            If AddStringSection2(retBuilder, sectionName, value, separator, replaceTypographs, sectionSeparator) Then
                Return retBuilder.ToString()
            Else
                Return ""
            End If
        End Function
        ''' <summary>
        ''' Reads back a value written by AddStringSection2. It finds "name" + valueSeparator
        ''' without regard to case, then takes either the text between the following pair of quotes
        ''' or, if there is no quote, the text up to the next sectionSeparator. When the name is
        ''' absent, the result is "". Passing the same replaceTypographs flag as the writer restores
        ''' escaped characters.
        ''' </summary>
        Public Function GetStringSection2(ByVal source As String, ByVal sectionName As String, Optional ByVal valueSeparator As String = "=", Optional ByVal replaceTypographs As Boolean = False, Optional ByVal sectionSeparator As String = " ", Optional UseAutoSepHandling As Boolean = True) As String
            Dim ans As String
            Dim pos As Integer

            pos = 0 : ans = ""
            ' Auto handling prefixes both the source and the name with the section separator when
            ' they lack it, so a search for " Len=" cannot match inside "SubLen=". With source
            ' Title="Hi" Len="5" and name "Len", the search text becomes " Len=" and is found at
            ' the space. Separators starting with "</" skip this step.
            If UseAutoSepHandling And sectionSeparator > "" And Left$(sectionSeparator, 2) <> "</" Then
                If Left$(source, Len(sectionSeparator)).ToLower <> sectionSeparator.ToLower Then source = sectionSeparator & source
                If Left$(sectionName, Len(sectionSeparator)).ToLower <> sectionSeparator.ToLower Then sectionName = sectionSeparator & sectionName
            End If

            ' Compare argument 1 is CompareMethod.Text, so names match without regard to case.
            pos = InStr(1, source, sectionName & valueSeparator, 1)
            If pos > 0 Then
                ' This call is made for its ByRef result: pos becomes the 1-based index of the
                ' value separator. The returned text is replaced by the calls below.
                ans = ParseLine(source, pos, valueSeparator, pos)
                If pos > 0 Then
                    ' Mid$ is 1-based, so pos + 1 is the character straight after the separator; a
                    ' quote there means a quoted value.
                    If Mid$(source, pos + 1, 1) = Chr(34) Then
                        ' Reading starts just past the opening quote and stops at the next quote,
                        ' with no trimming and no skipping of spaces, so spaces inside quotes
                        ' survive. An empty pair "" gives "" because the closing quote is found at
                        ' the start position.
                        ans = ParseLine(source, pos + 2, Chr(34), pos, False, False)
                    Else
                        ' Unquoted values end at the next section separator, or at the end of the
                        ' text, and are trimmed.
                        ans = ParseLine(source, pos + 1, sectionSeparator, pos)
                    End If
                End If
            End If

            If replaceTypographs Then ans = RestoreTypographics2(ans)
            Return ans
        End Function
        ''' <summary>
        ''' Positions are 1-based as in Mid and InStr. The text starts at the first non-blank
        ''' character from startPos, or at startPos itself when bRemoveLeadingSpaces is False, and
        ''' runs up to but not including endText, or to the end when endText is missing.
        ''' returnFinishPosition receives the 1-based index of endText, or 0. For example,
        ''' ParseLine("  ab,cd", 1, ",", p) returns "ab" and sets p to 5.
        ''' </summary>
        Public Function ParseLine(ByVal textLine As String, ByVal startPos As Integer, ByVal endText As String, ByRef returnFinishPosition As Integer, Optional ByVal trimResult As Boolean = True, Optional ByVal bRemoveLeadingSpaces As Boolean = True) As String
            Dim pos, pos2 As Integer, Ans, c As String

            ' On these early returns, and on the all-blank return below, returnFinishPosition is
            ' left as the caller passed it.
            If String.IsNullOrWhiteSpace(textLine) Then Return ("")
            If startPos <= 0 Then startPos = 1
            If bRemoveLeadingSpaces Then
                pos = startPos : pos2 = 0
                ' c.Trim() is empty for whitespace, so the loop stops at the first visible
                ' character, whose 1-based position is kept in pos2.
                Do Until pos > textLine.Length Or pos2 <> 0
                    c = textLine.Substring(pos - 1, 1)
                    If c.Trim.Length > 0 Then pos2 = pos
                    pos += 1
                Loop
            Else
                pos2 = startPos
            End If
            If pos2 = 0 Then Return ("")

            ' This InStr uses the project's Option Compare setting, binary unless changed, so
            ' endText is matched with case taken into account, unlike the name search in
            ' GetStringSection2.
            returnFinishPosition = InStr(pos2, textLine, endText)
            If returnFinishPosition > 0 Then
                Ans = Mid$(textLine, pos2, returnFinishPosition - pos2)
            Else
                Ans = Mid$(textLine, pos2)
            End If
            If trimResult Then Ans = Ans.Trim
            Return (Ans)
        End Function
        ''' <summary>
        ''' Replaces characters that would break a name="value" line, such as quotes, commas, tabs,
        ''' line breaks, pipes, ampersands and NUL, with {XX} tokens holding their hex character
        ''' code. Braces go through the placeholders Chr(1) and Chr(4) first; replacing "{" directly
        ''' would also rewrite the brace that begins "{7D}". For example, "a{b}" becomes
        ''' "a{7B}b{7D}", and a quote becomes "{22}".
        ''' </summary>
        Public Function ReplaceTypographics2(ByVal strSource As String) As String
            If strSource Is Nothing Then Return ("")
            Dim strRet As String
            strRet = strSource
            strRet = strRet.Replace("}", Chr(1))
            strRet = strRet.Replace("{", Chr(4))
            strRet = strRet.Replace(Chr(1), "{7D}")
            strRet = strRet.Replace(Chr(4), "{7B}")
            strRet = strRet.Replace(",", "{2C}")
            strRet = strRet.Replace(Chr(13), "{0D}")
            strRet = strRet.Replace(Chr(10), "{0A}")
            strRet = strRet.Replace(Chr(34), "{22}")
            strRet = strRet.Replace(Chr(9), "{09}")
            strRet = strRet.Replace("|", "{7C}")
            strRet = strRet.Replace("&", "{26}")
            strRet = strRet.Replace(Chr(0), "{00}")
            Return strRet
        End Function
        ''' <summary>
        ''' Reverses ReplaceTypographics2. The brace tokens are decoded last, through the same
        ''' placeholders, so braces that were literal text never combine with neighbours into a
        ''' token. Source "{0D}" was written as "{7B}0D{7D}", which contains no "{0D}" and so
        ''' restores to "{0D}", not a carriage return. Both "{0}" and "{00}" decode to Chr(0).
        ''' </summary>
        Public Function RestoreTypographics2(ByVal strSource As String) As String
            If strSource Is Nothing Then Return ("")
            Dim strRet As String
            strRet = strSource
            strRet = strRet.Replace("{0D}", Chr(13))
            strRet = strRet.Replace("{0A}", Chr(10))
            strRet = strRet.Replace("{22}", Chr(34))
            strRet = strRet.Replace("{09}", Chr(9))
            strRet = strRet.Replace("{7C}", "|")
            strRet = strRet.Replace("{26}", "&")
            strRet = strRet.Replace("{0}", Chr(0))
            strRet = strRet.Replace("{00}", Chr(0))
            strRet = strRet.Replace("{2C}", ",")
            strRet = strRet.Replace("{7D}", Chr(1))
            strRet = strRet.Replace("{7B}", Chr(4))
            strRet = strRet.Replace(Chr(1), "}")
            strRet = strRet.Replace(Chr(4), "{")
            Return (strRet)
        End Function
        ''' <summary>
        ''' Doubles single quotes for use inside a quoted SQL literal. Brackets are parked on Chr(1)
        ''' and Chr(2) so the brackets added around % and _ are not rewritten afterwards. For SQL
        ''' Server LIKE patterns, % and _ are bracketed and "[" becomes "[[]" so it matches
        ''' literally; SQL Server "50%_[a]" gives "50[%][_][[]a]". A null input raises
        ''' NullReferenceException.
        ''' </summary>
        Public Function EscapeSqlText(ByVal inString As String, ByVal isSqlServer As Boolean, Optional ByVal IsLIKEquery As Boolean = False) As String
            inString = inString.Replace("'", "''")
            inString = inString.Replace("[", Chr(1))
            inString = inString.Replace("]", Chr(2))
            If isSqlServer Then
                If IsLIKEquery Then
                    inString = inString.Replace("%", "[%]")
                    inString = inString.Replace("_", "[_]")
                End If
            Else
                inString = inString.Replace("%", "[%]")
            End If
            inString = inString.Replace(Chr(1), If(isSqlServer AndAlso IsLIKEquery, "[[]", "["))
            inString = inString.Replace(Chr(2), "]")
            Return (inString)
        End Function
        ''' <summary>
        ''' Key-press filter: it returns the key code unchanged when allowed and 0 to swallow it.
        ''' Backspace 8, tab 9, carriage return 13 and escape 27 always pass, as does 46, the ASCII
        ''' period, so a period gets through even under Numbers. Every other code is checked as a
        ''' one-character string by CheckString.
        ''' </summary>
        Public Function LimitKeys(ByVal keyAscii As Integer, ByVal LimitTo As CheckStringTypeEnum) As Integer
            Select Case keyAscii
                Case 8, 9, 13, 27, 46 'backspace and other things
                Case Else
                    If (CheckString(Chr(keyAscii), LimitTo)) Then
                    Else
                        keyAscii = 0
                    End If
            End Select
            Return keyAscii
        End Function
        ''' <summary>
        ''' Checks each character's Asc code against ASCII ranges: 48–57 digits, 65–90 upper case,
        ''' 97–122 lower case. UCaseAlphabet accepts lower-case letters as well as upper-case ones.
        ''' AlphabetAndSpace accepts letters, digits and space. Any code from 123 up is rejected in
        ''' the letter cases. An empty string, or an enum value with no case, returns True.
        ''' </summary>
        Public Function CheckString(ByVal check As String, ByVal OP As CheckStringTypeEnum) As Boolean
            'This function will return true if the text belongs to what is selected

            Dim i As Integer
            Dim N As Integer

            Select Case OP
                Case CheckStringTypeEnum.Numbers
                    For i = 1 To Len(check)
                        N = Asc(Mid(check, i, 1))
                        If N < 48 Or N > 57 Then Return (False)
                    Next
                Case CheckStringTypeEnum.AlphaNumeric
                    For i = 1 To Len(check)
                        N = Asc(Mid(check, i, 1))
                        If N <= 47 Or (N >= 58 And N <= 64) Or (N >= 91 And N <= 96) Or N >= 123 Then
                            Return (False)
                        End If
                    Next
                Case CheckStringTypeEnum.UCaseAlphabet
                    For i = 1 To Len(check)
                        N = Asc(Mid(check, i, 1))
                        If N <= 64 Or (N >= 91 And N <= 96) Or N >= 123 Then
                            Return (False)
                        End If
                    Next
                Case CheckStringTypeEnum.AlphabetAndSpace
                    For i = 1 To Len(check)
                        N = Asc(Mid(check, i, 1))
                        If (N <= 47 And N <> 32) Or (N >= 58 And N <= 64) Or (N >= 91 And N <= 96) Or N >= 123 Then
                            Return (False)
                        End If
                    Next
                Case CheckStringTypeEnum.NumbersAndSpace
                    For i = 1 To Len(check)
                        N = Asc(Mid(check, i, 1))
                        If (N < 48 Or N > 57) And N <> 32 Then
                            Return (False)
                        End If
                    Next
            End Select
            Return (True)
        End Function
        Public Function SanitiseString(s As String) As String
            ' \p{C} covers the Unicode "Other" categories, such as control, format, private-use
            ' and unassigned characters, so tabs, line breaks and zero-width characters are
            ' removed while visible text and ordinary spaces stay.
            Return System.Text.RegularExpressions.Regex.Replace(s, "\p{C}+", String.Empty)
        End Function
        ''' <summary>
        ''' With alphaNumericOnly, everything except ASCII letters and digits is removed, including
        ''' spaces, punctuation and accented letters, so "Café 1!" becomes "Caf1".
        ''' </summary>
        Public Function SanitiseString(s As String, alphaNumericOnly As Boolean) As String
            If alphaNumericOnly = True Then
                Return System.Text.RegularExpressions.Regex.Replace(s, "[^a-zA-Z0-9]", String.Empty)
            Else
                Return System.Text.RegularExpressions.Regex.Replace(s, "\p{C}+", String.Empty)
            End If
        End Function
        ''' <summary>
        ''' Counts runs of non-blank text between spaces. Line breaks are folded to spaces first,
        ''' and CRLF is turned to CR before CR to LF, so each break counts once. Empty pieces from
        ''' repeated spaces are then filtered out, so "one  two" followed by a line break and
        ''' "three" gives 3. Tabs are not separators, so words joined by a tab count as one.
        ''' </summary>
        Public Function GetWordCount(str As String) As Integer
            Dim wordCount As Integer
            Dim separators() As String
            Dim strs As String()
            Dim validStrs As IEnumerable(Of String)

            If String.IsNullOrWhiteSpace(str) Then Return (0)

            str = str.Replace(vbCrLf, vbCr)
            str = str.Replace(vbCr, vbLf)
            str = str.Replace(vbLf, " ")

            separators = {" "}
            strs = str.Split(separators, StringSplitOptions.None)

            validStrs = strs.Where(Function(s) Not String.IsNullOrWhiteSpace(s))

            wordCount = validStrs.Count

            Return (wordCount)
        End Function
        ''' <summary>
        ''' Returns the value of the first argument written as prefix=value, matching the prefix
        ''' without regard to case: prefix "model" with "MODEL=abc" gives "abc". A missing argument
        ''' or a bare "model=" gives "". One leading quote is removed, and a closing quote is
        ''' removed only if an opening quote was.
        ''' </summary>
        Public Function GetArgStringSection(args As String(), argumentPrefix As String) As String
            Dim model As String
            Dim len As Integer

            If args Is Nothing Then Return ("")
            If args.Length = 0 Then Return ("")
            model = args.FirstOrDefault(Function(s) s.StartsWith(argumentPrefix & "=", StringComparison.InvariantCultureIgnoreCase))
            If String.IsNullOrWhiteSpace(model) Then Return ("")
            len = (argumentPrefix & "=").Length
            If len >= model.Length Then Return ("")
            model = model.Substring(len)
            If model.StartsWith((Chr(34))) Then
                model = model.Substring(1)
                If model.EndsWith(Chr(34)) Then model = model.Substring(0, model.Length - 1)
            End If
            Return (model)
        End Function
        ''' <summary>
        ''' Hashes the UTF-8 bytes and formats each byte as two upper-case hex digits, giving a
        ''' 32-character string. A null text fails in GetBytes.
        ''' </summary>
        Public Function GetMD5CheckSum(ByVal text As String) As String
            Using md5 As MD5 = MD5.Create()
                Dim data As Byte() = md5.ComputeHash(Encoding.UTF8.GetBytes(text))
                Return String.Concat(data.Select(Function(x As Byte) x.ToString("X2")))
            End Using
        End Function
        ''' <summary>
        ''' Gives the same Guid for the same text by passing the 16 MD5 bytes straight to the Guid
        ''' constructor. Encoding.Default is used here, not UTF-8, so for non-ASCII text the hash
        ''' can differ from GetMD5CheckSum. Even for equal hashes, Guid.ToString reorders the first
        ''' three groups of bytes, so it does not equal the hex checksum. Blank text or any
        ''' exception gives Guid.Empty.
        ''' </summary>
        Public Function GetGuidForString(ByVal text As String) As Guid
            If String.IsNullOrWhiteSpace(text) Then Return Guid.Empty
            Try
                Using md5 As MD5 = MD5.Create()
                    Dim data As Byte() = md5.ComputeHash(Encoding.[Default].GetBytes(text))
                    Dim retGuid As New Guid(data)
                    Return retGuid
                End Using
            Catch ex As Exception
                Return Guid.Empty
            End Try
        End Function
        ''' <summary>
        ''' Opens conn on a background thread and polls until the open finishes or TimeOutMs passes.
        ''' It returns True only if Open completed within the wait, and otherwise copies any
        ''' exception message to strOutMessage. When the wait runs out, the thread is not stopped,
        ''' so the open attempt carries on and conn may still open later.
        ''' </summary>
        Public Function QuickOpen(ByVal conn As Data.SqlClient.SqlConnection, ByRef TimeOutMs As Integer, ByRef strOutMessage As String) As Boolean
            Dim timer As New Stopwatch()
            Dim ret As Boolean = False
            Dim _strOutMessage As String = ""

            ' Open the connection
            Dim thread As New Threading.Thread(
                Sub()
                    Try
                        'Try To Open
                        timer.Start()
                        conn.Open()
                        ret = True
                    Catch ex As Exception
                        _strOutMessage = ex.Message
                    End Try
                End Sub
            )
            ' As a background thread, an Open call that never returns will not keep the process
            ' alive at exit.
            thread.IsBackground = True
            thread.Start()

            ' Wait for it...
            Do While TimeOutMs > timer.ElapsedMilliseconds
                ' Join(1) waits one millisecond and returns True once the thread has ended, which
                ' ends the wait early. The stopwatch starts inside the thread, so the timeout is
                ' counted from when the open begins.
                If thread.Join(1) Then Exit Do
            Loop
            strOutMessage = _strOutMessage
            QuickOpen = ret
        End Function
        ''' <summary>
        ''' Wraps alterSql in a guard against sys.columns so a schema script can run again safely:
        ''' the change runs only when the column does not yet exist. For example, ("Tracks",
        ''' "Rating", "ALTER TABLE dbo.Tracks ADD Rating INT NULL") produces IF NOT EXISTS (SELECT 1
        ''' FROM sys.columns WHERE Name = N'Rating' AND Object_ID = Object_ID(N'dbo.Tracks')) BEGIN
        ''' ... END. A blank argument returns "".
        ''' </summary>
        Public Function CreateSqlTableColumnCheckAddition(ByVal tableName As String, ByVal columnName As String, ByVal alterSql As String) As String
            If String.IsNullOrWhiteSpace(tableName) OrElse String.IsNullOrWhiteSpace(columnName) OrElse String.IsNullOrWhiteSpace(alterSql) Then
                Return ("")
            End If

            ' Cheapo check
            If Not tableName.StartsWith("dbo.", StringComparison.InvariantCultureIgnoreCase) Then
                ' Unqualified names get the dbo schema so Object_ID resolves the table the same
                ' way whatever the caller's default schema.
                tableName = "dbo." & tableName
            End If

            ' The column and table names have single quotes doubled for the N'...' literals, while
            ' alterSql is inserted unchanged inside BEGIN...END.
            Dim retSql As String = String.Format("IF NOT EXISTS (" & vbCrLf & "SELECT 1 FROM sys.columns WHERE Name = N'{0}' AND Object_ID = Object_ID(N'{1}')" & vbCrLf & ")" & vbCrLf & "BEGIN" & vbCrLf & "    {2}" & vbCrLf & "END", columnName.Replace("'", "''"), tableName.Replace("'", "''"), alterSql)
            Return (retSql)
        End Function
        ''' <summary>
        ''' Returns the specified arguments in a single string
        ''' </summary>
        ''' <param name="args">List of arguments</param>
        ''' <returns>Command Line Arguments</returns>
        ''' <remarks></remarks>
        Public Function CombineCommandLineArgs(ByVal args As Collections.ObjectModel.ReadOnlyCollection(Of String)) As String
            ' Arguments are joined with single spaces and no quoting, so {"a", "b c"} gives "a b
            ' c" and the original split cannot be recovered. An empty collection gives "".
            Dim thisString As New StringBuilder("")

            With thisString
                For Count As Integer = 0 To args.Count - 1
                    .Append(args(Count)).Append(" ")
                Next
            End With

            If thisString.Length = 0 Then Return ("")

            'Result is terminated in a space, cut it and return the actual thing to us
            Return Left(thisString.ToString, thisString.Length - 1)
        End Function
        ''' <summary>
        ''' Returns a Task that completes when the process exits, or is cancelled through
        ''' cancellationToken. An already exited process gets a completed task at once. The TrySet
        ''' forms keep exit and cancellation from conflicting when both happen.
        ''' </summary>
        <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1068:CancellationTokenParametersMustComeLast")>
        <System.Runtime.CompilerServices.Extension>
        Public Function WaitForExitAsync(process As Diagnostics.Process, Optional cancellationToken As Threading.CancellationToken = Nothing) As Threading.Tasks.Task
            Dim tcs As Threading.Tasks.TaskCompletionSource(Of Object)
            If process.HasExited Then
                Return Threading.Tasks.Task.CompletedTask
            Else
                tcs = New Threading.Tasks.TaskCompletionSource(Of Object)
                ' Without EnableRaisingEvents, the Exited event is never raised and the task would
                ' never complete.
                process.EnableRaisingEvents = True
                AddHandler process.Exited, Function(sender, args) tcs.TrySetResult(Nothing)
                ' The default token cannot be cancelled, so a registration is made only for a real
                ' token.
                If cancellationToken.CanBeCanceled Then cancellationToken.Register(Sub() tcs.TrySetCanceled())
                ' HasExited is checked again after the handler is attached, so a process that
                ' ended between the first check and AddHandler still yields a completed task.
                Return If(process.HasExited, Threading.Tasks.Task.CompletedTask, tcs.Task)
            End If
        End Function
        ''' <summary>
        ''' Lists each distinct enum value with the text EnumFunctions.GetEnumDescription gives for
        ''' it. Distinct over the boxed values drops aliases that share a value, keeping the first,
        ''' in the order GetValues returns them. The assignment to Integer converts implicitly, so
        ''' an underlying value outside the Integer range fails. A non-enum type gives an empty
        ''' list.
        ''' </summary>
        Public Function EnumToKeyValuePairs(enumType As Type) As List(Of KeyValuePair(Of Integer, String))
            Dim retList As New List(Of KeyValuePair(Of Integer, String))
            Dim vals As Array
            Dim val As Integer

            If Not enumType.IsEnum Then Return (retList)

            vals = System.Enum.GetValues(enumType).Cast(Of Object).Distinct.ToArray
            For Count As Integer = 0 To vals.Length - 1
                val = vals(Count)
                retList.Add(New KeyValuePair(Of Integer, String)(val, EnumFunctions.GetEnumDescription(vals(Count))))
            Next

            Return (retList)
        End Function
        ''' <summary>
        ''' Builds a custom TimeSpan format string from requiredParts, then formats the absolute
        ''' value and adds "-" for negatives, because custom TimeSpan formats drop the sign. Hours
        ''' and minutes are always shown from one hour up, and minutes from one minute up; below a
        ''' minute only the flagged parts appear. After the first part, later fields are two-digit.
        ''' Without LeadingZeroes, 1 h 2 min 5 s with Secs gives "%h\:mm\:ss", which is "1:02:05",
        ''' and 75 s without Hours gives "1:15". Only the hours component, 0–23, is formatted, so
        ''' whole days are not shown.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension>
        Public Function TrimmedTime(ByVal currentValue As TimeSpan, Optional ByVal requiredParts As TrimTimeParts = TrimTimeParts.LMinsSecs) As String
            Dim thisString As String = ""
            Dim secs As Double
            Dim pc As Boolean
            Dim lz As Boolean = ((requiredParts And TrimTimeParts.LeadingZeroes) = TrimTimeParts.LeadingZeroes)
            Dim sd As Boolean

            secs = Math.Abs(currentValue.TotalSeconds)
            sd = lz

            Select Case secs
                Case Is >= 3600
                    thisString = (If(lz, "hh", "%h")) + "\:mm"
                    sd = True
                Case Is >= 60
                    If (requiredParts And TrimTimeParts.Hours) Then
                        thisString = (If(lz, "hh", "%h")) + "\:mm"
                    Else
                        thisString = If(lz, "mm", "%m")
                    End If
                    sd = True
                Case Else
                    If (requiredParts And TrimTimeParts.Hours) Then
                        thisString = If(lz, "hh", "%h")
                        pc = True : lz = True : sd = True
                    End If
                    If (requiredParts And TrimTimeParts.Mins) Then
                        thisString = (If(thisString > "", thisString + "\:", "")) + (If(lz, "mm", "%m"))
                        pc = True : lz = True : sd = True
                    End If
            End Select

            ' The seconds field is zero-padded whenever a larger part precedes it, so 65 s becomes
            ' "1:05" rather than "1:5".
            If (requiredParts And TrimTimeParts.Secs) Then
                thisString += If(sd, "\:ss", "\:%s")
            End If

            ' Hundredths and Milliseconds each add their own fraction field, so setting both
            ' appends two fractions one after the other.
            If (requiredParts And TrimTimeParts.Hundredths) Then
                thisString += "\.ff"
            End If

            If (requiredParts And TrimTimeParts.Milliseconds) Then
                thisString += "\.fff"
            End If

            Dim retString = currentValue.ToString(thisString, CultureInfo.CurrentUICulture)
            If currentValue.TotalSeconds < 0 Then Return ("-" & retString)
            Return (retString)
        End Function
        ''' <summary>
        ''' Parses with the current culture. With LMinsSecs, a two-part text such as "1:30" is read
        ''' as minutes and seconds.
        ''' </summary>
        Public Function ParseTrimmedTime(ByVal text As String, ByVal requiredParts As TrimTimeParts) As TimeSpan
            ' TimeSpan.Parse reads "1:30" as hours and minutes, so a two-part LMinsSecs text gets
            ' a zero hours field: "1:30" becomes "0:1:30", which is 90 seconds, and "-1:30"
            ' becomes "-0:1:30". Other texts, and other flag values, go to TimeSpan.Parse
            ' unchanged and untrimmed; a null text raises ArgumentNullException.
            If requiredParts = TrimTimeParts.LMinsSecs AndAlso text IsNot Nothing AndAlso text.Split(":"c).Length = 2 Then
                text = text.Trim()
                text = If(text.StartsWith("-"), "-0:" & text.Substring(1), "0:" & text)
            End If
            Return TimeSpan.Parse(text)
        End Function
        ''' <summary>
        ''' The DateTime constructor always gives Unspecified, so the original Kind is put back;
        ''' minutes, seconds and fractions are dropped, so 10:47:30 becomes 10:00.
        ''' </summary>
        Public Function RoundDownToHour(ByVal value As DateTime) As DateTime
            Dim ans As DateTime
            ans = New DateTime(value.Year, value.Month, value.Day, value.Hour, 0, 0)
            Return DateTime.SpecifyKind(ans, value.Kind)
        End Function
        ''' <summary>
        ''' An hour is always added, even to a time already on the hour: 10:00:00 becomes 11:00,
        ''' while 10:47 also becomes 11:00.
        ''' </summary>
        Public Function RoundUpToHour(ByVal value As DateTime) As DateTime
            Dim ans As DateTime
            ans = New DateTime(value.Year, value.Month, value.Day, value.Hour, 0, 0).AddHours(1)
            Return DateTime.SpecifyKind(ans, value.Kind)
        End Function
        Public Function RoundDownToDay(value As DateTime) As DateTime
            Return DateTime.SpecifyKind(New DateTime(value.Year, value.Month, value.Day), value.Kind)
        End Function
        ''' <summary>
        ''' Rounds the time of day up to a whole second and adds it back to the date, so 23:59:59.5
        ''' moves to midnight of the next day. Date keeps the original Kind.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension>
        Public Function RoundUpToSecond(value As DateTime) As DateTime
            Return value.Date.Add(RoundUpToSecond(value.TimeOfDay))
        End Function
        ''' <summary>
        ''' Ceiling of the total seconds: 1.2 s becomes 2 s, while -1.5 s becomes -1 s because
        ''' ceiling moves toward zero for negatives.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension>
        Public Function RoundUpToSecond(value As TimeSpan) As TimeSpan
            Return TimeSpan.FromSeconds(Math.Ceiling(value.TotalSeconds))
        End Function
        Public Function RoundUpToMillisecond(value As TimeSpan) As TimeSpan
            Return TimeSpan.FromMilliseconds(Math.Ceiling(value.TotalMilliseconds))
        End Function

        ''' <summary>
        ''' Floor of the total minutes: 90 s becomes 1 min, while -30 s becomes -1 min.
        ''' </summary>
        Public Function RoundDownToMinute(value As TimeSpan) As TimeSpan
            Return TimeSpan.FromMinutes(Math.Floor(value.TotalMinutes))
        End Function
        Public Function RoundUpToMinute(value As TimeSpan) As TimeSpan
            Return TimeSpan.FromMinutes(Math.Ceiling(value.TotalMinutes))
        End Function

        <System.Runtime.CompilerServices.Extension>
        Public Function RoundDownToSecond(value As TimeSpan) As TimeSpan
            Return TimeSpan.FromSeconds(Math.Floor(value.TotalSeconds))
        End Function
        ''' <summary>
        ''' Clamps in seconds: 90 s with bounds 0 and 60 gives 60 s. If minValue exceeds maxValue,
        ''' the result is maxValue.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension>
        Public Function ToRange(value As TimeSpan, minValue As TimeSpan, maxValue As TimeSpan) As TimeSpan
            Return TimeSpan.FromSeconds(Math.Min(Math.Max(value.TotalSeconds, minValue.TotalSeconds), maxValue.TotalSeconds))
        End Function
        ''' <summary>
        ''' Equal values return value2, as in Min below; TimeSpan equality means either one serves.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension>
        Public Function Max(value1 As TimeSpan, value2 As TimeSpan) As TimeSpan
            If value1 > value2 Then Return value1
            Return value2
        End Function
        <System.Runtime.CompilerServices.Extension>
        Public Function Min(value1 As TimeSpan, value2 As TimeSpan) As TimeSpan
            If value1 < value2 Then Return value1
            Return value2
        End Function
        ''' <summary>
        ''' Inclusive window of secondDate plus or minus nearnessSeconds: 10:00:05 against 10:00:00
        ''' with 5 gives True, and with 4 gives False. DateTime comparison looks only at ticks, so
        ''' Kind is ignored. A negative nearness inverts the window and always gives False.
        ''' </summary>
        Public Function IsDateNear(firstDate As DateTime, secondDate As DateTime, nearnessSeconds As Single) As Boolean
            Dim nearness As TimeSpan = TimeSpan.FromSeconds(nearnessSeconds)
            If firstDate > (secondDate + nearness) Then Return False
            If firstDate < (secondDate - nearness) Then Return False
            Return True
        End Function
        ''' <summary>
        ''' Same inclusive window as IsDateNear, but on TimeSpans and with a Double tolerance;
        ''' negative tolerances always give False.
        ''' </summary>
        Public Function IsTimeNear(firstNumber As TimeSpan, secondNumber As TimeSpan, nearnessSeconds As Double) As Boolean
            Dim nearness As TimeSpan = TimeSpan.FromSeconds(nearnessSeconds)
            If firstNumber > (secondNumber + nearness) Then Return False
            If firstNumber < (secondNumber - nearness) Then Return False
            Return True
        End Function
        ''' <summary>
        ''' Removes the remainder of the ticks after division by timeSpan. With 15 minutes, 10:47:30
        ''' becomes 10:45. Ticks count from DateTime.MinValue, so spans that do not divide a day
        ''' evenly, such as 7 minutes, align to that origin and not to midnight. Zero spans return
        ''' early, which avoids a division by zero, and MinValue and MaxValue are returned
        ''' unchanged.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension>
        Public Function Truncate(dateTime As DateTime, timeSpan As TimeSpan) As DateTime
            If timeSpan = TimeSpan.Zero Then Return dateTime
            If dateTime = DateTime.MinValue OrElse dateTime = DateTime.MaxValue Then Return dateTime
            Return dateTime.AddTicks(-(dateTime.Ticks Mod timeSpan.Ticks))
        End Function
        ''' <summary>
        ''' Compares calendar date first and then hour, so the same hour on different days is False;
        ''' Kind is not considered.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension>
        Public Function IsSameHour(dt1 As DateTime, dt2 As DateTime) As Boolean
            If dt1.Date <> dt2.Date Then Return False
            Return dt1.Hour = dt2.Hour
        End Function
        ''' <summary>
        ''' In these custom formats, "/" and ":" are the current culture's date and time separators,
        ''' so output can differ by culture. Unknown enum values fall back to the general ToString.
        ''' </summary>
        Public Function ToFixedFormat(dt As DateTime, format As DateFormatEnum) As String
            Select Case format
                Case DateFormatEnum.dfDDMMYYYYHHMMSS
                    Return dt.ToString("dd/MM/yyyy HH:mm:ss")
                Case DateFormatEnum.dfYYYYMMDD
                    Return dt.ToString("yyyy-MM-dd")
                Case DateFormatEnum.dfYYYYMMDDHHMMSS
                    Return dt.ToString("yyyy-MM-dd HH:mm:ss")
                Case DateFormatEnum.dfYYYYMMDDHHMMSSFFF
                    Return dt.ToString("yyyy-MM-dd HH:mm:ss.fff")
                Case DateFormatEnum.dfHHMMSS
                    Return dt.ToString("HH:mm:ss")
                Case DateFormatEnum.dfYYYYMMDDHHMM
                    Return dt.ToString("yyyy-MM-dd HH:mm")
                Case DateFormatEnum.dfHHMM
                    Return dt.ToString("HH:mm")
                Case Else
                    Return dt.ToString()
            End Select
        End Function
        ''' <summary>
        ''' Weekday with Monday first gives 1 to 7, so Monday 00:xx gives 0, Wednesday 14:00 gives
        ''' (3 - 1) * 24 + 14 = 62, and Sunday 23:xx gives 167.
        ''' </summary>
        Public Function GetHourInWeek(currentDate As DateTime) As Integer
            Return (Weekday(currentDate, Microsoft.VisualBasic.FirstDayOfWeek.Monday) - 1) * 24 + currentDate.Hour
        End Function
        ''' <summary>
        ''' Counts Monday-based weeks from the OLE Automation date origin, not the week of the year.
        ''' Unspecified dates are treated as local, the time is dropped so ToOADate is a whole
        ''' number, and "\" is integer division, so the count steps up by one each Monday: a Sunday
        ''' and the following Monday differ by 1.
        ''' </summary>
        Public Function GetWeekNumber(currentDate As DateTime) As Integer
            Dim d As DateTime = If(currentDate.Kind = DateTimeKind.Unspecified, DateTime.SpecifyKind(currentDate, DateTimeKind.Local), currentDate)
            Dim dLocal As DateTime = d.ToLocalTime()
            dLocal = dLocal.Date
            Return (CInt(Math.Round(dLocal.ToOADate + 5) \ 7 - 1))
        End Function
        ''' <summary>
        ''' Because of the shift, a Monday to Wednesday late in December can report week 1, which
        ''' belongs to the next ISO year; the result does not say which year the week belongs to.
        ''' </summary>
        Public Function GetIso8601WeekOfYear(time As DateTime) As Integer
            ' Seriously cheat.  If its Monday, Tuesday or Wednesday, then it'll 
            ' be the same week# as whatever Thursday, Friday or Saturday are,
            ' and we always get those right
            Dim day As System.DayOfWeek = CultureInfo.InvariantCulture.Calendar.GetDayOfWeek(time)
            If day >= DayOfWeek.Monday AndAlso day <= DayOfWeek.Wednesday Then
                time = time.AddDays(3)
            End If

            ' Return the week of our adjusted day
            Return CultureInfo.InvariantCulture.Calendar.GetWeekOfYear(time, CalendarWeekRule.FirstFourDayWeek, DayOfWeek.Monday)
        End Function
        ''' <summary>
        ''' Uses the system's first-day-of-week setting, so the result depends on the machine's
        ''' regional settings.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension>
        Public Function StartOfWeek(dt As DateTime) As DateTime
            Return StartOfWeek(dt, Microsoft.VisualBasic.FirstDayOfWeek.System)
        End Function
        ''' <summary>
        ''' Weekday gives 1 for startDayOfWeek itself, so stepping back diff - 1 days lands on the
        ''' week start. A Thursday with a Monday start has Weekday 4 and goes back 3 days to Monday
        ''' at midnight.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension>
        Public Function StartOfWeek(dt As DateTime, startDayOfWeek As Microsoft.VisualBasic.FirstDayOfWeek) As DateTime
            Dim diff As Integer = Weekday(dt, startDayOfWeek)
            Dim ans = dt.AddDays(-1 * (diff - 1)).Date
            Return (ans)
        End Function
        ''' <summary>
        ''' Calendar quarters: months 1–3 give 1, 4–6 give 2, 7–9 give 3, and the rest give 4.
        ''' </summary>
        Public Function ToQuarter(dt As DateTime) As Integer
            If dt.Month <= 3 Then Return 1
            If dt.Month <= 6 Then Return 2
            If dt.Month <= 9 Then Return 3
            Return 4
        End Function
        ''' <summary>
        ''' Converts to local time, so Unspecified inputs are treated as UTC, then picks a label by
        ''' whole calendar days from today. Today gives the time alone or "Today, ...". Minus 1
        ''' gives "Yesterday, ..." and plus 1 "Tomorrow, ...". From 2 to 6 days back it gives the
        ''' weekday name. Anything else gives the short date. The time uses LongTimePattern, so it
        ''' normally includes seconds. The words are fixed English while dates follow the current
        ''' culture.
        ''' </summary>
        Public Function GetFriendlyLocalTimeText(ByVal dateUtc As DateTime, ByVal includeToday As Boolean) As String
            Dim dtfi As DateTimeFormatInfo, local As DateTime, dateDiff As Integer

            dtfi = CultureInfo.CurrentCulture.DateTimeFormat
            local = dateUtc.ToLocalTime()
            dateDiff = (local.Date - Now.Date).Days
            With local
                Select Case dateDiff
                    Case 0
                        If includeToday Then
                            Return String.Format("Today, {0}", .ToString(dtfi.LongTimePattern))
                        Else
                            Return String.Format("{0}", .ToString(dtfi.LongTimePattern))
                        End If
                    Case -1
                        Return String.Format("Yesterday, {0}", .ToString(dtfi.LongTimePattern))
                    Case -6 To -2
                        Return String.Format("{0}, {1}", .ToString("dddd"), .ToString(dtfi.LongTimePattern))
                    Case 1
                        Return String.Format("Tomorrow, {0}", .ToString(dtfi.LongTimePattern))
                    Case Else
                        Return String.Format("{0} {1}", .ToString(dtfi.ShortDatePattern), .ToString(dtfi.LongTimePattern))
                End Select
            End With
        End Function
        Public Function GetNiceDurationString(totalDuration As System.TimeSpan) As String
            Dim thisString As String
            ' The test is one day or more, and seconds are dropped. Example: 1 day 3
            ' h 5 min gives "1 day, 3 hours, 5 mins". Anything under a minute gives "0 mins".
            If totalDuration.TotalDays >= 1 Then
                thisString = String.Format("{0} {1}", totalDuration.Days, Pluralise("day", totalDuration.Days))
                If totalDuration.Hours > 0 Then
                    thisString &= String.Format(", {0:0} {1}", totalDuration.Hours, Pluralise("hour", totalDuration.Hours))
                End If
                If totalDuration.Minutes > 0 Then
                    thisString &= String.Format(", {0:0} {1}", totalDuration.Minutes, Pluralise("min", totalDuration.Minutes))
                End If
            Else
                ' Between one hour and one day, days are zero and only hours and minutes appear;
                ' below an hour only minutes appear, so 59 min 59 s gives "59 mins".
                If totalDuration.TotalHours >= 1 Then
                    thisString = String.Format("{0} {1}", totalDuration.Hours, Pluralise("hour", totalDuration.Hours))
                    If totalDuration.Minutes > 0 Then
                        thisString &= String.Format(", {0:0} {1}", totalDuration.Minutes, Pluralise("min", totalDuration.Minutes))
                    End If
                Else
                    thisString = String.Format("{0:0} {1}", totalDuration.Minutes, Pluralise("min", totalDuration.Minutes))
                End If
            End If
            Return thisString
        End Function
        ''' <summary>
        ''' Both bounds are inclusive, so IsInRange(5, 1, 5) is True; if minValue exceeds maxValue,
        ''' every value is out of range.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension>
        Public Function IsInRange(ByVal currentValue As Integer, ByVal minValue As Integer, ByVal maxValue As Integer) As Boolean
            If currentValue < minValue Or currentValue > maxValue Then
                Return (False)
            Else
                Return (True)
            End If
        End Function
        <System.Runtime.CompilerServices.Extension>
        Public Function IsInRange(ByVal currentValue As Int16, ByVal minValue As Int16, ByVal maxValue As Int16) As Boolean
            If currentValue < minValue Or currentValue > maxValue Then
                Return (False)
            Else
                Return (True)
            End If
        End Function
        <System.Runtime.CompilerServices.Extension>
        Public Function IsInRange(ByVal currentValue As Int64, ByVal minValue As Int64, ByVal maxValue As Int64) As Boolean
            If currentValue < minValue Or currentValue > maxValue Then
                Return (False)
            Else
                Return (True)
            End If
        End Function
        <System.Runtime.CompilerServices.Extension>
        Public Function IsInRange(ByVal currentValue As Single, ByVal minValue As Single, ByVal maxValue As Single) As Boolean
            If currentValue < minValue Or currentValue > maxValue Then
                Return (False)
            Else
                Return (True)
            End If
        End Function
        ''' <summary>
        ''' Comparisons with NaN are always false, so a NaN currentValue passes both tests and is
        ''' reported as in range.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension>
        Public Function IsInRange(ByVal currentValue As Double, ByVal minValue As Double, ByVal maxValue As Double) As Boolean
            If currentValue < minValue Or currentValue > maxValue Then
                Return (False)
            Else
                Return (True)
            End If
        End Function
        <System.Runtime.CompilerServices.Extension>
        Public Function IsInRange(ByVal currentValue As TimeSpan, ByVal minValue As TimeSpan, ByVal maxValue As TimeSpan) As Boolean
            If currentValue < minValue Or currentValue > maxValue Then
                Return (False)
            Else
                Return (True)
            End If
        End Function
        <System.Runtime.CompilerServices.Extension>
        Public Function IsInRange(ByVal currentValue As DateTime, ByVal minValue As DateTime, ByVal maxValue As DateTime) As Boolean
            If currentValue < minValue Or currentValue > maxValue Then
                Return (False)
            Else
                Return (True)
            End If
        End Function
        ''' <summary>
        ''' The tolerance is inclusive: (10, 12, 2) is True and (10, 13, 2) is False. secondNumber
        ''' plus or minus nearness is checked Integer arithmetic, so sums beyond the Integer range
        ''' raise OverflowException.
        ''' </summary>
        Public Function IsNumberNear(firstNumber As Integer, secondNumber As Integer, nearness As Integer) As Boolean
            If firstNumber > secondNumber + nearness Then Return (False)
            If firstNumber < secondNumber - nearness Then Return (False)
            Return True
        End Function
        Public Function IsNumberNear(firstNumber As Double, secondNumber As Double, nearness As Double) As Boolean
            If firstNumber > secondNumber + nearness Then Return (False)
            If firstNumber < secondNumber - nearness Then Return (False)
            Return (True)
        End Function
        Public Function IsNumberNear(firstNumber As Single, secondNumber As Single, nearness As Single) As Boolean
            If firstNumber > secondNumber + nearness Then Return (False)
            If firstNumber < secondNumber - nearness Then Return (False)
            Return (True)
        End Function
        <System.Runtime.CompilerServices.Extension>
        Public Function ToRange(ByVal currentValue As Double, ByVal minValue As Double, ByVal maxValue As Double) As Double
            Return Math.Min(Math.Max(currentValue, minValue), maxValue)
        End Function
        ''' <summary>
        ''' These Min and Max overloads return the smaller or larger of the two arguments; despite
        ''' the parameter names, they do not clamp.
        ''' </summary>
        Public Function Min(ByVal currentValue As Double, ByVal minValue As Double) As Double
            Return Math.Min(currentValue, minValue)
        End Function
        Public Function Max(ByVal currentValue As Double, ByVal maxValue As Double) As Double
            Return Math.Max(currentValue, maxValue)
        End Function
        Public Function Min(ByVal currentValue As Int64, ByVal minValue As Int64) As Int64
            Return Math.Min(currentValue, minValue)
        End Function
        Public Function Max(ByVal currentValue As Int64, ByVal maxValue As Int64) As Int64
            Return Math.Max(currentValue, maxValue)
        End Function
        <System.Runtime.CompilerServices.Extension>
        Public Function ToRange(currentValue As Integer, minValue As Integer, maxValue As Integer) As Integer
            Return Math.Min(Math.Max(currentValue, minValue), maxValue)
        End Function
        <System.Runtime.CompilerServices.Extension>
        Public Function ToRange(currentValue As UInt16, minValue As UInt16, maxValue As UInt16) As UInt16
            Return Math.Min(Math.Max(currentValue, minValue), maxValue)
        End Function
        Public Function Min(ByVal currentValue As Integer, ByVal minValue As Integer) As Integer
            Return Math.Min(currentValue, minValue)
        End Function
        Public Function Max(ByVal currentValue As Integer, ByVal maxValue As Integer) As Integer
            Return Math.Max(currentValue, maxValue)
        End Function
        Public Function Min(ByVal currentValue As Int16, ByVal minValue As Int16) As Int16
            Return Math.Min(currentValue, minValue)
        End Function
        Public Function Max(ByVal currentValue As Int16, ByVal maxValue As Int16) As Int16
            Return Math.Max(currentValue, maxValue)
        End Function
        <System.Runtime.CompilerServices.Extension>
        Public Function ToRange(currentValue As Decimal, minValue As Decimal, maxValue As Decimal) As Decimal
            Return Math.Min(Math.Max(currentValue, minValue), maxValue)
        End Function
        <System.Runtime.CompilerServices.Extension>
        Public Function ToRange(currentValue As Int16, minValue As Int16, maxValue As Int16) As Int16
            Return Math.Min(Math.Max(currentValue, minValue), maxValue)
        End Function
        <System.Runtime.CompilerServices.Extension>
        Public Function ToRange(currentValue As Single, minValue As Single, maxValue As Single) As Single
            Return Math.Min(Math.Max(currentValue, minValue), maxValue)
        End Function
        <System.Runtime.CompilerServices.Extension>
        Public Function ToRange(currentValue As Int64, minValue As Int64, maxValue As Int64) As Int64
            Return Math.Min(Math.Max(currentValue, minValue), maxValue)
        End Function
        ''' <summary>
        ''' Next(0, 2) yields 0 or 1, since the upper bound is exclusive, so True has even odds.
        ''' </summary>
        Public Function GetFiftyFifty(random As Random) As Boolean
            Return (random.Next(0, 2) = 1)
        End Function
        ''' <summary>
        ''' Next(0, 3) yields 0, 1 or 2, and only 1 counts, so True comes up about one time in
        ''' three.
        ''' </summary>
        Public Function GetOneInThree(random As Random) As Boolean
            Return (random.Next(0, 3) = 1)
        End Function
        ''' <summary>
        ''' Groups integers into runs where each value is at most one above the previous. For
        ''' example, [5, 1, 2, 3, 7, 8] gives [[1, 2, 3], [5], [7, 8]]. The caller's list is sorted
        ''' in place. Null or empty input returns Nothing, not an empty list. A single item returns
        ''' one one-item range without sorting.
        ''' </summary>
        Public Function ToContiguousRanges(items As List(Of Integer)) As List(Of List(Of Integer))
            Dim retVal As List(Of List(Of Integer))
            Dim currentRange As List(Of Integer)
            Dim singular As List(Of Integer)

            If items Is Nothing OrElse Not items.Any Then Return (Nothing)
            If items.Count = 1 Then
                singular = New List(Of Integer)({items.First})
                Return New List(Of List(Of Integer))({singular})
            End If

            items.Sort(Function(a, b) a.CompareTo(b))

            retVal = New List(Of List(Of Integer))
            currentRange = New List(Of Integer)
            For Count = 0 To items.Count - 1
                Dim current = items(Count)
                ' Each existing range accepts values from its minimum minus 1 to its maximum plus
                ' 1; the first such range takes the value, otherwise a new range starts.
                Dim range = retVal.Where(Function(r) current >= (r.Min - 1) AndAlso current <= (r.Max + 1)).FirstOrDefault

                If range Is Nothing Then
                    range = New List(Of Integer)
                    retVal.Add(range)
                    range.Add(current)
                Else
                    ' With the list sorted, a value at or below the range's first element is a
                    ' duplicate of it, and duplicates found further in are inserted next to their
                    ' twin, so repeats stay in the output side by side.
                    If current <= range.First Then
                        range.Insert(0, current)
                    Else
                        Dim insertPos = range.IndexOf(current)
                        If insertPos > -1 Then
                            range.Insert(insertPos, current)
                        Else
                            range.Add(current)
                        End If
                    End If
                End If
            Next

            Return (retVal)
        End Function
        ''' <summary>
        ''' Shuffles in place with the Fisher–Yates method and returns the same list. Each position
        ''' swaps with a random position from itself to the end; Next's upper bound is exclusive,
        ''' hence n + 1. A read-only list fails on the first assignment.
        ''' </summary>
        Public Function RandomizeList(Of T)(list As IList(Of T)) As IList(Of T)
            Dim n = list.Count - 1
            Dim value As T
            Dim index As Integer
            Dim rnd As New Random

            For Count As Integer = 0 To n
                index = rnd.Next(Count, n + 1)
                value = list(index)
                list(index) = list(Count)
                list(Count) = value
            Next
            Return list
        End Function
        ''' <summary>
        ''' Draws a point in [0, total weight) and walks the running sum of weights until it reaches
        ''' the point. With weights A = 1 and B = 3, the total is 4; a draw of 2.5 passes A at 1 and
        ''' stops at B at 4, so B wins three times in four. The sequence is enumerated twice and
        ''' must yield the same items both times. An empty sequence returns the default value of T.
        ''' </summary>
        Public Function RandomElementByWeight(Of T)(sequence As IEnumerable(Of T), weightSelector As Func(Of T, Single)) As T
            Dim totalWeight As Single = sequence.Sum(weightSelector)
            Dim itemWeightIndex As Single = CSng(New Random().NextDouble()) * totalWeight
            Dim currentWeightIndex As Single = 0.0

            Dim weightedItems = From weightedItem As T In sequence Select New With {.Value = weightedItem, .Weight = weightSelector(weightedItem)}

            For Each weightedItem In weightedItems
                currentWeightIndex += weightedItem.Weight
                If currentWeightIndex >= itemWeightIndex Then Return weightedItem.Value
            Next

            Return (Nothing)
        End Function
        ''' <summary>
        ''' Null lists and null or empty search text give False, so an empty entry in the list is
        ''' never reported; otherwise any entry equal under comp counts.
        ''' </summary>
        Public Function Contains(source As List(Of String), toCheck As String, comp As StringComparison) As Boolean
            Return If(source IsNot Nothing AndAlso Not String.IsNullOrEmpty(toCheck), source.Any(Function(x) String.Compare(x, toCheck, comp) = 0), False)
        End Function
        ''' <summary>
        ''' Splits items into lists of batchSize, with the last one shorter: 7 items in batches of 3
        ''' give sizes 3, 3 and 1. When the count is at most batchSize, a single batch holding every
        ''' item is returned, so empty input gives one empty batch. A size of zero or less throws
        ''' ArgumentException.
        ''' </summary>
        Public Function ToBatches(Of T)(items As IEnumerable(Of T), batchSize As Integer) As List(Of List(Of T))
            Dim retList As New List(Of List(Of T))
            Dim tmpList As List(Of T)
            Dim batches As Double

            If batchSize <= 0 Then
                Throw New ArgumentException($"{ NameOf(batchSize)} must be greater than zero.")
            End If
            If items.Count <= batchSize Then
                retList.Add(items.ToList)
                Return (retList)
            End If

            tmpList = items.ToList
            batches = Math.Ceiling(tmpList.Count / batchSize)
            For Count = 1 To batches
                retList.Add(tmpList.Take(batchSize).ToList)
                tmpList = tmpList.Skip(batchSize).ToList
            Next

            Return (retList)
        End Function
        ''' <summary>
        ''' Safe on Nothing: returns False for a null sequence instead of throwing, and True when
        ''' there is at least one element.
        ''' </summary>
        <System.Runtime.CompilerServices.Extension>
        Public Function HasItems(Of T)(enumerable As IEnumerable(Of T)) As Boolean
            Return enumerable IsNot Nothing AndAlso enumerable.Any()
        End Function
        ''' <summary>
        ''' Equality test only: the result is True when neither endpoint is Nothing, ports match and
        ''' addresses match. If either Address is Nothing, the addresses are skipped and only the
        ''' ports decide.
        ''' </summary>
        Public Function CompareTo(ByRef ip1 As System.Net.IPEndPoint, ByRef ip2 As System.Net.IPEndPoint) As Boolean
            'Is IP1 bigger than or the same as IP2 - returns false if not equal, If both parts are equal then returns TRUE

            If (ip1 Is Nothing) Or (ip2 Is Nothing) Then Return (False)
            If ip1.Address IsNot Nothing AndAlso ip2.Address IsNot Nothing AndAlso (Not ip1.Address.Equals(ip2.Address)) Then Return (False)
            If (ip1.Port <> ip2.Port) Then Return (False)

            Return (True)
        End Function
        ''' <summary>
        ''' Sets every host bit to 1 by ORing each address byte with the inverted mask byte: byte 20
        ''' with mask byte 0 gives 255, and with mask byte 255 it stays 20. IPv4 and IPv6 arguments
        ''' cannot be mixed, because their byte lengths differ and that throws.
        ''' </summary>
        Public Function GetBroadcastAddress(address As IPAddress, subnetMask As IPAddress) As IPAddress
            Dim ipAdressBytes() As Byte = address.GetAddressBytes()
            Dim subnetMaskBytes() As Byte = subnetMask.GetAddressBytes()

            If Not ipAdressBytes.Length = subnetMaskBytes.Length Then Throw New ArgumentException("Lengths of IP address And subnet mask do Not match.")

            Dim broadcastAddress(ipAdressBytes.Length - 1) As Byte
            Dim counter As Integer
            For counter = 0 To broadcastAddress.Length - 1
                broadcastAddress(counter) = (ipAdressBytes(counter) Or (subnetMaskBytes(counter) Xor 255))
            Next
            Return New IPAddress(broadcastAddress)
        End Function
        ''' <summary>
        ''' Keeps only the network bits by ANDing each byte with the mask byte: byte 20 with mask
        ''' byte 240 gives 16. The byte lengths must match, as in GetBroadcastAddress.
        ''' </summary>
        Public Function GetNetworkAddress(address As IPAddress, subnetMask As IPAddress) As IPAddress
            Dim ipAdressBytes() As Byte = address.GetAddressBytes()
            Dim subnetMaskBytes() As Byte = subnetMask.GetAddressBytes()

            If Not ipAdressBytes.Length = subnetMaskBytes.Length Then Throw New ArgumentException("Lengths of IP address And subnet mask do Not match.")

            Dim broadcastAddress(ipAdressBytes.Length - 1) As Byte
            For Count As Integer = 0 To broadcastAddress.Length - 1
                broadcastAddress(Count) = (ipAdressBytes(Count) And (subnetMaskBytes(Count)))
            Next

            Return New IPAddress(broadcastAddress)
        End Function
        ''' <summary>
        ''' Two addresses share a subnet when masking both gives the same network address;
        ''' IPAddress.Equals compares address family and bytes.
        ''' </summary>
        Public Function IsInSameSubnet(address2 As IPAddress, address As IPAddress, subnetMask As IPAddress) As Boolean
            Dim network1 As IPAddress = GetNetworkAddress(address, subnetMask)
            Dim network2 As IPAddress = GetNetworkAddress(address2, subnetMask)

            Return network1.Equals(network2)
        End Function
        ''' <summary>
        ''' Returns a string of an integer value in the invariant (xx.yy) locale culture Is always used.
        ''' </summary>
        ''' <param name="value">The integer value to coerce to a string.</param>
        ''' <remarks>Comma/period (,/.) swapping is common in europe</remarks>
        <System.Runtime.CompilerServices.Extension>
        Public Function ToInvariantString(ByVal value As Integer) As String
            Return value.ToString(CultureInfo.InvariantCulture)
        End Function
        <System.Runtime.CompilerServices.Extension>
        Public Function ToInvariantString(ByVal value As Int64) As String
            Return value.ToString(CultureInfo.InvariantCulture)
        End Function
        <System.Runtime.CompilerServices.Extension>
        Public Function ToInvariantString(ByVal value As Single) As String
            Return value.ToString(CultureInfo.InvariantCulture)
        End Function
        <System.Runtime.CompilerServices.Extension>
        Public Function ToInvariantString(ByVal value As Int16) As String
            Return value.ToString(CultureInfo.InvariantCulture)
        End Function
        <System.Runtime.CompilerServices.Extension>
        Public Function ToInvariantString(ByVal value As Double) As String
            Return value.ToString(CultureInfo.InvariantCulture)
        End Function
        <System.Runtime.CompilerServices.Extension>
        Public Function ToInvariantString(ByVal value As Decimal) As String
            Return value.ToString(CultureInfo.InvariantCulture)
        End Function
        <System.Runtime.CompilerServices.Extension>
        Public Function ToInvariantString(ByVal enumValue As [Enum]) As String
            Return Convert.ToInt32(enumValue).ToString(CultureInfo.InvariantCulture)
        End Function
        <System.Runtime.CompilerServices.Extension>
        Public Function ToLongDateTimeString(dt As DateTime) As String
            Return String.Format("{0} {1}", dt.ToLongDateString, dt.ToLongTimeString)
        End Function
        <System.Runtime.CompilerServices.Extension>
        Public Function ToShortDateTimeString(dt As DateTime) As String
            Return String.Format("{0} {1}", dt.ToShortDateString, dt.ToShortTimeString)
        End Function
        ''' <summary>
        ''' Counts Monday-to-Friday days from startDate to endDate inclusive, with no holiday
        ''' handling; a start after the end gives 0. Full DateTimes are compared, so the time of day
        ''' matters: Monday 09:00 to Friday 08:00 counts 4, because Friday 09:00 is later than
        ''' Friday 08:00.
        ''' </summary>
        Public Function GetWorkingDays(ByVal startDate As Date, ByVal endDate As Date) As Integer
            Dim retVal As Integer = 0
            Dim thisDate As Date = startDate

            Do Until thisDate > endDate
                If thisDate.DayOfWeek = DayOfWeek.Saturday Or thisDate.DayOfWeek = DayOfWeek.Sunday Then
                Else
                    retVal += 1
                End If
                thisDate = thisDate.AddDays(1)
            Loop

            Return retVal
        End Function
        ''' <summary>
        ''' Starts from the current local time and lets each part split on "T" replace the date or
        ''' time in turn. "nowday+N" means now plus N days. "nowhour+N" means the start of the
        ''' current hour plus N hours. "yyyy-mm-dd" replaces the date, and "hh:mm[:ss]" replaces the
        ''' time of day. A trailing "Z" on the second part marks the text as UTC. For example,
        ''' "nowday+1T09:30" gives tomorrow at 09:30 local. Unrecognised parts are ignored, so bad
        ''' text returns the current time instead of failing. Empty text returns Nothing, which is
        ''' DateTime.MinValue.
        ''' </summary>
        Public Function ParseDate(ByVal strDate As String) As DateTime
            Dim baseDate As DateTime
            Dim lParts() As String
            Dim utc As Boolean

            ' Extract - non-data items from string

            If strDate = "" Then Return (Nothing)

            ' If we are passed JSON format dates in Javascipt date time format, strip off excess T'ss etc.
            baseDate = DateTime.Now
            ' Split is case-sensitive, so only an upper-case "T" divides the date from the time;
            ' the parts are lower-cased afterwards, which is why the UTC marker is checked as "z".
            lParts = Split(strDate, "T")
            For idxPart As Integer = LBound(lParts) To UBound(lParts)
                lParts(idxPart) = LCase(Trim(lParts(idxPart)))
                If idxPart = 1 And Right(lParts(idxPart), 1) = "z" Then 'Must be UTC time
                    utc = True
                    lParts(idxPart) = Left(lParts(idxPart), Len(lParts(idxPart)) - 1)
                End If
                If Left(lParts(idxPart), 6) = "nowday" Then ' Accept nowday+X and nowdayX format
                    ' This part resets the whole base date to now, so any earlier part's effect is
                    ' lost. Val reads the signed number after the keyword, and a bare "nowday"
                    ' reads as 0.
                    baseDate = Now.AddDays(Val(Mid(lParts(idxPart), 7)))
                ElseIf Left(lParts(idxPart), 7) = "nowhour" Then  ' Accept nowhour+X and nowhourX format
                    Dim targetHour As Integer

                    ' The target hour may fall below 0 or above 23; adding it to midnight rolls
                    ' the date backward or forward, and minutes and seconds become zero.
                    targetHour = Now.Hour + CInt(Val(Mid(lParts(idxPart), 8)))
                    baseDate = baseDate.Date.AddHours(targetHour)
                ElseIf lParts(idxPart) Like "####-##-##" Then 'Because it looks like javascript format
                    ' In Like patterns, "#" matches one digit. Mid is 1-based, so positions 1–4,
                    ' 6–7 and 9–10 hold year, month and day. An impossible date such as month 13
                    ' raises ArgumentOutOfRangeException.
                    Dim dt As DateTime = New DateTime(CInt(Mid(lParts(idxPart), 1, 4)), CInt(Mid(lParts(idxPart), 6, 2)), CInt(Mid(lParts(idxPart), 9, 2)))
                    baseDate = dt.Add(baseDate.TimeOfDay)
                ElseIf lParts(idxPart) Like "##:##:##" Or lParts(idxPart) Like "##:##" Then 'Because it looks like javascript format
                    If lParts(idxPart) Like "##:##" Then
                        lParts(idxPart) = lParts(idxPart) & ":00"
                    End If
                    ' A "hh:mm" part first gets ":00" appended, so its seconds read as 0 from
                    ' positions 7–8.
                    Dim ts As TimeSpan = New TimeSpan(CInt(Mid(lParts(idxPart), 1, 2)), CInt(Mid(lParts(idxPart), 4, 2)), CInt(Mid(lParts(idxPart), 7, 2)))
                    baseDate = baseDate.Date.Add(ts)
                ElseIf idxPart > 0 AndAlso (lParts(idxPart) Like "##-##-##" Or lParts(idxPart) Like "##-##") Then 'Because it looks like javascript format
                    If lParts(idxPart) Like "##-##" Then
                        lParts(idxPart) = lParts(idxPart) & ":00"
                    End If
                    Dim ts As TimeSpan = New TimeSpan(CInt(Mid(lParts(idxPart), 1, 2)), CInt(Mid(lParts(idxPart), 4, 2)), CInt(Mid(lParts(idxPart), 7, 2)))
                    baseDate = baseDate.Date.Add(ts)
                End If
            Next

            ' The parsed wall time is relabelled as UTC and then converted, so "...T10:00Z" yields
            ' 10:00 UTC shown in local time.
            If utc Then
                baseDate = DateTime.SpecifyKind(baseDate, DateTimeKind.Utc).ToLocalTime
            End If

            ParseDate = baseDate
        End Function
        ''' <summary>
        ''' TVM_SETEXTENDEDSTYLE and TVM_GETEXTENDEDSTYLE are the Win32 tree-view message base
        ''' 0x1100 plus the offsets shown. The disk-full codes are Win32 errors in HRESULT form
        ''' (prefix 0x8007), written as signed Integers, the form Exception.HResult reports.
        ''' </summary>
        Public Class NativeConstants
            Public Const TVM_SETEXTENDEDSTYLE = &H1100 + 44
            Public Const TVM_GETEXTENDEDSTYLE = &H1100 + 45
            Public Const TVS_EX_DOUBLEBUFFER = &H4
            Public Const WS_MAXIMIZEBOX As Integer = &H10000
            Public Const WS_MINIMIZEBOX As Integer = &H20000
            Public Const ERROR_DISK_FULL = -2147024784
            Public Const ERROR_HANDLE_DISK_FULL = -2147024857 'Also ERROR_NOT_ENOUGH_SPACE as an alias for this too
        End Class
        ''' <summary>
        ''' The Declare statements bind to the ANSI "A" exports of user32. Window handles and
        ''' parameters are passed as 32-bit integers.
        ''' </summary>
        Public Class NativeMethods
            ''' <summary>
            ''' With GWL_STYLE, GetWindowLong returns the window style bits, which can be tested
            ''' against NativeConstants such as WS_MAXIMIZEBOX.
            ''' </summary>
            Declare Function GetWindowLong Lib "user32" Alias "GetWindowLongA" (ByVal hwnd As Int32, ByVal nIndex As GetWindowLongFlagsEnum) As Int32

            Public Declare Function SendMessage Lib "user32" Alias "SendMessageA" (
                                        ByVal hWnd As Integer,
                                        ByVal wMsg As Integer,
                                        ByVal wParam As Integer,
                                        ByVal lParam As Integer) As Integer

        End Class
        ''' <summary>
        ''' Negative indices select the fixed data kept for each window, passed as nIndex to
        ''' NativeMethods.GetWindowLong; GWL_STYLE and GWL_EXSTYLE return the style and extended
        ''' style bits.
        ''' </summary>
        <Flags>
        Public Enum GetWindowLongFlagsEnum As Integer
            GWL_EXSTYLE = -20
            GWL_HINSTANCE = -6
            GWL_HWNDPARENT = -8
            GWL_ID = -12
            GWL_STYLE = -16
            GWL_USERDATA = -21
            GWL_WNDPROC = -4
        End Enum
    End Module
End Namespace
