' An XmlTextReader that rewrites the text of unnamespaced lastBuildDate and pubDate elements into
' RFC 1123 UTC strings. It accepts dates whose month is written as a Welsh name or abbreviation.
' ReadStartElement raises a flag on entering such an element, ReadEndElement lowers it, and
' ReadString consults it. Date text goes through the Welsh parser first, then through a general
' invariant-culture parse that assumes UTC when no offset is given. Text that neither parser
' accepts raises a FormatException, which escapes to whatever is loading the feed.
Imports System.Globalization
Imports System.Text.RegularExpressions

Namespace SmartInfo.Traffic
Friend Class WelshXmlReader
    Inherits Xml.XmlTextReader

    Private readingDate As Boolean = False
    ''' <summary>
    ''' Keys match case-insensitively. Abbreviations appear with and without a trailing period,
    ''' while Mai, Awst and Medi have a single form.
    ''' </summary>
    Private Shared ReadOnly _WelshMonthNumbers As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase) From {
        {"Ion", 1},
        {"Ion.", 1},
        {"Ionawr", 1},
        {"Chwef", 2},
        {"Chwef.", 2},
        {"Chwefror", 2},
        {"Maw", 3},
        {"Maw.", 3},
        {"Mawrth", 3},
        {"Ebr", 4},
        {"Ebr.", 4},
        {"Ebrill", 4},
        {"Mai", 5},
        {"Meh", 6},
        {"Meh.", 6},
        {"Mehefin", 6},
        {"Gorff", 7},
        {"Gorff.", 7},
        {"Gorffennaf", 7},
        {"Awst", 8},
        {"Medi", 9},
        {"Hyd", 10},
        {"Hyd.", 10},
        {"Hydref", 10},
        {"Tach", 11},
        {"Tach.", 11},
        {"Tachwedd", 11},
        {"Rhag", 12},
        {"Rhag.", 12},
        {"Rhagfyr", 12}
    }

    ''' <summary>
    ''' Example: "Mon, 5 Ion. 2030 08:30:00 +0100" is cut after the comma, and its month maps to 1.
    ''' The offset becomes "+01:00", giving "2030-01-05 08:30:00 +01:00". Returning False instead of
    ''' throwing lets ReadString try the general parser next.
    ''' </summary>
    Private Shared Function TryParseTrafficWalesDate(value As String, ByRef result As DateTimeOffset) As Boolean
        If String.IsNullOrWhiteSpace(value) Then
            Return False
        End If

        Dim normalizedValue = value.Trim()
        ' Everything up to and including the first comma, normally a weekday name, is dropped.
        Dim commaIndex = normalizedValue.IndexOf(","c)
        If commaIndex >= 0 Then
            normalizedValue = normalizedValue.Substring(commaIndex + 1).Trim()
        End If

        ' The whole string must be day, month token, four-digit year, HH:mm:ss and an offset of Z,
        ' GMT, ±hh:mm or ±hhmm. Extra text anywhere makes the match fail.
        Dim match = Regex.Match(normalizedValue,
            "^(?<day>\d{1,2})\s+(?<month>[^\s]+)\s+(?<year>\d{4})\s+(?<time>\d{2}:\d{2}:\d{2})\s+(?<offset>Z|GMT|[+-]\d{2}:?\d{2})$",
            RegexOptions.IgnoreCase Or RegexOptions.CultureInvariant)

        If Not match.Success Then
            Return False
        End If

        Dim monthNumber As Integer
        If Not _WelshMonthNumbers.TryGetValue(match.Groups("month").Value, monthNumber) Then
            Return False
        End If

        Dim offset = match.Groups("offset").Value
        If offset.Equals("Z", StringComparison.OrdinalIgnoreCase) OrElse offset.Equals("GMT", StringComparison.OrdinalIgnoreCase) Then
            offset = "+00:00"
        ElseIf Regex.IsMatch(offset, "^[+-]\d{4}$") Then
            ' "zzz" in the exact format below needs the colon form, so "+0100" becomes "+01:00".
            offset = offset.Insert(3, ":")
        End If

        ' The day is zero-padded to match "dd". Out-of-range values such as hour 25 or day 31 of a
        ' 30-day month make TryParseExact return False.
        Return DateTimeOffset.TryParseExact(
            String.Format(CultureInfo.InvariantCulture, "{0}-{1:00}-{2:00} {3} {4}", match.Groups("year").Value, monthNumber, Integer.Parse(match.Groups("day").Value, CultureInfo.InvariantCulture), match.Groups("time").Value, offset),
            "yyyy-MM-dd HH:mm:ss zzz",
            CultureInfo.InvariantCulture,
            DateTimeStyles.None,
            result)
    End Function

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(s As System.IO.Stream)
        MyBase.New(s)
    End Sub

    Public Sub New(inputUri As String)
        MyBase.New(inputUri)
    End Sub

    Public Overrides Sub ReadStartElement()
        If String.Equals(NamespaceURI, String.Empty, StringComparison.InvariantCultureIgnoreCase) Then
            If String.Equals(LocalName, "lastBuildDate", StringComparison.InvariantCultureIgnoreCase) OrElse String.Equals(LocalName, "pubDate", StringComparison.InvariantCultureIgnoreCase) Then
                readingDate = True
            End If
        End If
        MyBase.ReadStartElement()
    End Sub

    Public Overrides Sub ReadEndElement()
        If readingDate = True Then
            readingDate = False
        End If
        MyBase.ReadEndElement()
    End Sub

    Public Overrides Function ReadString() As String
        ' The base text is read before the flag is checked, so element content is consumed the
        ' same way whether or not it is a date.
        Dim value = MyBase.ReadString()

        If Not readingDate OrElse String.IsNullOrWhiteSpace(value) Then
            Return value
        End If

        Dim result As DateTimeOffset
        If TryParseTrafficWalesDate(value, result) Then
            Return result.UtcDateTime.ToString("R", CultureInfo.InvariantCulture)
        End If

        ' AssumeUniversal makes text without an offset count as UTC rather than local time.
        If DateTimeOffset.TryParse(value, CultureInfo.InvariantCulture, DateTimeStyles.AllowLeadingWhite Or DateTimeStyles.AllowTrailingWhite Or DateTimeStyles.AllowInnerWhite Or DateTimeStyles.AssumeUniversal, result) Then
            Return result.UtcDateTime.ToString("R", CultureInfo.InvariantCulture)
        End If

        Throw New FormatException(String.Format(CultureInfo.InvariantCulture, "The Traffic Wales RSS date '{0}' could not be parsed.", value))
    End Function
End Class
End Namespace
