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

    Private Shared ReadOnly ExtensionsByMimeType As New Dictionary(Of String, String)(StringComparer.InvariantCultureIgnoreCase) From {
        {"image/jpeg", ".jpg"}, {"image/pjpeg", ".jpg"}, {"image/png", ".png"}, {"image/gif", ".gif"}, {"image/bmp", ".bmp"},
        {"image/tiff", ".tif"}, {"image/webp", ".webp"}, {"audio/mpeg", ".mp3"}, {"audio/mp3", ".mp3"}, {"audio/wav", ".wav"},
        {"audio/x-wav", ".wav"}, {"audio/wave", ".wav"}, {"audio/ogg", ".ogg"}, {"application/ogg", ".ogg"},
        {"audio/x-ms-wma", ".wma"}, {"audio/mp4", ".m4a"}, {"audio/aac", ".aac"}, {"audio/flac", ".flac"}, {"text/plain", ".txt"},
        {"text/html", ".htm"}, {"text/xml", ".xml"}, {"application/xml", ".xml"}}

    ''' <summary>
    ''' The file extension (with its dot) for a MIME type, or "" for a type it doesn't know.
    ''' </summary>
    Public Shared Function ExtensionFromMimeType(mimeType As String) As String
        If String.IsNullOrWhiteSpace(mimeType) Then Return ""
        Dim ext As String = Nothing
        Return If(ExtensionsByMimeType.TryGetValue(mimeType.Split(";"c)(0).Trim, ext), ext, "")
    End Function

    ''' <summary>
    ''' The MIME type for a file extension (with or without its dot); application/octet-stream for
    ''' one it doesn't know.
    ''' </summary>
    Public Shared Function MimeTypeFromExtension(extension As String) As String
        If String.IsNullOrWhiteSpace(extension) Then Return "application/octet-stream"
        Dim ext As String = If(extension.StartsWith("."), extension, "." & extension)
        Dim known = ExtensionsByMimeType.FirstOrDefault(Function(kv) kv.Value.Equals(ext, StringComparison.InvariantCultureIgnoreCase))
        Return If(known.Key, "application/octet-stream")
    End Function

    ''' <summary>
    ''' A news setting kept as text in the database's settings; False when it can't be written.
    ''' </summary>
    Public Shared Function WriteStringSettingToDatabase(connection As Data.SqlClient.SqlConnection, itemName As String, itemValue As String, defaultValue As String, silentMode As Boolean) As Boolean
        Return DatabaseMethods.WriteSettingToDatabase(connection, itemName, itemValue, defaultValue, silentMode)
    End Function

    ''' <summary>
    ''' A news setting kept as a number in the database's settings; False when it can't be written.
    ''' </summary>
    Public Shared Function WriteNumericSettingToDatabase(connection As Data.SqlClient.SqlConnection, itemName As String, itemValue As Double, defaultValue As Double, silentMode As Boolean) As Boolean
        Return DatabaseMethods.WriteNumericSettingToDatabase(connection, itemName, itemValue, defaultValue, silentMode)
    End Function

    ''' <summary>
    ''' A new image of source's size times scaleFactor, drawn with high-quality resampling; Nothing
    ''' for no source or a size that comes to less than one pixel.
    ''' </summary>
    Public Shared Function ScaleImage(source As Drawing.Image, scaleFactor As Double) As Drawing.Image
        If source Is Nothing Then Return Nothing
        Dim width = CInt(Math.Round(source.Width * scaleFactor))
        Dim height = CInt(Math.Round(source.Height * scaleFactor))
        If width < 1 OrElse height < 1 Then Return Nothing
        Dim scaled As New Drawing.Bitmap(width, height)
        Using g = Drawing.Graphics.FromImage(scaled)
            g.InterpolationMode = Drawing.Drawing2D.InterpolationMode.HighQualityBicubic
            g.DrawImage(source, 0, 0, width, height)
        End Using
        Return scaled
    End Function

    ''' <summary>
    ''' The one HTML helper of the news core (stories' text and fonts), set up by InitHtmlHelper.
    ''' </summary>
    Public Shared ReadOnly Property HtmlHelper As New MyriadDatabaseCore6.HtmlHelper

    ''' <summary>
    ''' Sets up the HTML helper on the program's thread; the program calls it once at start-up.
    ''' </summary>
    Public Shared Sub InitHtmlHelper()
        HtmlHelper.InitialiseViaDispatcher()
    End Sub

    ''' <summary>
    ''' The folder of the profile's local files that holds the CMS publishing helpers
    ''' (News\CMSApp\MyriadNewsPost<Name>.exe).
    ''' </summary>
    Public Shared Function GetLocalNewsCMSAppPath(profileName As String) As String
        Return IO.Path.Combine(MyriadMediaEngineCore6.MediaEngCoreShared.GetMyriadLocalFilesDirectory(profileName, MyriadMediaEngineCore6.MediaEngCoreShared.MyriadVersionEnum.Six), "News", "CMSApp")
    End Function

End Class

End Namespace
