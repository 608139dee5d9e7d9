' Static helpers that turn ENCO DBF text into .NET values. Most return Nothing for blank or
' unparsable input instead of throwing, so EncoGroup's parsed properties can expose nullable
' results directly.
Imports System.Globalization

Friend Class EncoParsers
    Public Shared Function ParseUsDate(ByVal value As String) As DateTime?
        If String.IsNullOrWhiteSpace(value) Then
            Return Nothing
        End If

        Dim formats = New String() {"M/d/yy", "MM/dd/yy", "M/d/yyyy", "MM/dd/yyyy"}
        Dim parsed As DateTime
        ' After trimming, only the four US month/day/year patterns are accepted: "7/4/2024" and
        ' "07/04/24" parse, while ISO dates or trailing times of day are rejected.
        If DateTime.TryParseExact(value.Trim(), formats, CultureInfo.GetCultureInfo("en-US"), DateTimeStyles.None, parsed) Then
            Return parsed
        End If

        Return Nothing
    End Function

    Public Shared Function ParseSeconds(ByVal value As String) As TimeSpan?
        If String.IsNullOrWhiteSpace(value) Then
            Return Nothing
        End If

        Dim seconds As Double
        ' Uses the invariant culture with a float style, so "90.5" gives 1 minute 30.5 seconds
        ' whatever the machine locale, and exponent forms are allowed.
        If Double.TryParse(value.Trim(), NumberStyles.Float, CultureInfo.InvariantCulture, seconds) Then
            Return TimeSpan.FromSeconds(seconds)
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Removes trailing nulls and surrounding whitespace that often appear in DBFs.
    ''' </summary>
    Public Shared Function CleanDbfString(ByVal value As String) As String
        If value Is Nothing Then
            Return Nothing
        End If

        ' Removes every NUL anywhere in the string, not only trailing ones, then trims whitespace
        ' from both ends.
        Return value.Replace(ControlChars.NullChar, String.Empty).Trim()
    End Function

    ''' <summary>
    ''' Attempts to decode ENCO DBF fields that appear as UTF-16 bytes but get surfaced as single-byte strings by generic readers.
    ''' </summary>
    Public Shared Function DecodeDbfUnicodeField(ByVal raw As String, ByVal singleByteEncoding As Text.Encoding) As String
        If String.IsNullOrEmpty(raw) Then
            Return String.Empty
        End If

        ' If the string contains few null characters, treat it as already proper text.
        If Not (raw.Count(Function(ch As Char) ch = ControlChars.NullChar) > raw.Length \ 4) Then
            Return raw.TrimEnd()
        End If

        ' Recovers the original bytes through the given single-byte encoding, then pads an odd
        ' count with a zero byte so UTF-16 little-endian decoding sees whole code units.
        Dim bytes = singleByteEncoding.GetBytes(raw)
        If bytes.Length Mod 2 <> 0 Then
            Array.Resize(bytes, bytes.Length + 1)
        End If

        Dim decoded = Text.Encoding.Unicode.GetString(bytes)
        Return decoded.TrimEnd(ControlChars.NullChar, " "c)
    End Function

    Public Shared Function ParseMmSsDuration(ByVal value As String) As TimeSpan?
        If String.IsNullOrWhiteSpace(value) Then
            Return Nothing
        End If

        Dim parts = value.Trim().Split(":"c)
        ' Exactly one colon is required, so "1:02:03" or "45" give Nothing.
        If parts.Length <> 2 Then
            Return Nothing
        End If

        Dim minutes As Integer
        If Not Integer.TryParse(parts(0), minutes) Then
            Return Nothing
        End If

        Dim seconds As Integer
        If Not Integer.TryParse(parts(1), seconds) Then
            Return Nothing
        End If

        ' Seconds must lie in 0 to 59, but minutes are not bounded, so "90:00" gives 1 hour 30
        ' minutes.
        If seconds < 0 OrElse seconds > 59 Then
            Return Nothing
        End If

        Return New TimeSpan(0, minutes, seconds)
    End Function

    ''' <summary>
    ''' Converts the ENCO/Unix epoch fields (seconds since 1970-01-01 UTC) into local DateTime values.
    ''' </summary>
    Public Shared Function ParseUnixTimestamp(ByVal value As String) As DateTime?
        If String.IsNullOrWhiteSpace(value) Then
            Return Nothing
        End If

        Dim seconds As Double
        If Not Double.TryParse(value.Trim(), NumberStyles.Float, CultureInfo.InvariantCulture, seconds) Then
            Return Nothing
        End If

        ' "0" gives midnight 1 January 1970 UTC before local conversion. Fractional seconds are
        ' kept, and a value outside DateTime's range makes AddSeconds throw.
        Dim epoch As New DateTime(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc)
        Return epoch.AddSeconds(seconds).ToLocalTime()
    End Function
End Class
