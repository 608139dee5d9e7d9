' Where a station's log files are read from or written to (a folder, an FTP server or Dropbox),
' and how each day's file is named: prefix, date format and suffix, with an optional related
' file (such as a reconciliation file) of the same name and another suffix.
Imports System.IO
Imports Newtonsoft.Json

Public Class LogFilesLocation
    Implements IDropboxSettings

    Private Const CRYPTO_PASSWORD As String = "<LOGFILES_CRYPTO_PASSWORD>"
    Private Const CRYPTO_SALT As String = "<LOGFILES_CRYPTO_SALT>"
    Private Const CRYPTO_INIT_VECTOR As String = "<LOGFILES_CRYPTO_IV>"

    Public Enum LocationTypeEnum
        Files = 0
        Local = Files
        FTP = 1
        Dropbox = 2
        ''' <summary>
        ''' One file in the folder that every export appends to, rather than one a day.
        ''' </summary>
        SingleCombinedLogFile = 3
    End Enum

    Private _MyriadDatabase As MyriadDatabase

    Public Sub New()
    End Sub

    Public Sub New(myriadDatabase As MyriadDatabase, stationId As Integer, name As String, isImportEnabled As Boolean, hasRelatedFiles As Boolean)
        _MyriadDatabase = myriadDatabase
        Me.StationId = stationId
        Me.Name = name
        Me.IsImportEnabled = isImportEnabled
        If hasRelatedFiles Then Me.RelatedSuffix = ".rec"
    End Sub

    <JsonIgnore> Public Property StationId As Integer
    <JsonIgnore> Public Property Name As String

    Public Property LocationType As LocationTypeEnum = LocationTypeEnum.Files
    Public Property IsImportEnabled As Boolean
    Public Property FirstFilePath As String = ""
    Public Property Prefix As String = ""
    Public Property FilenameFormat As String = "yyyyMMdd"
    Public Property Suffix As String = ".log"
    Public Property RelatedSuffix As String = ""
    Public Property UseUTCForFilenames As Boolean
    Public Property UseHourOffset As Boolean
    Public Property HourOffset As Integer
    Public Property MediaFieldIsExternalReference As Boolean
    Public Property RemoveAdsFromBreaks As Boolean

    Public Property FtpHost As String = ""
    Public Property FtpUsername As String = ""
    Public Property FtpPassword As String = ""
    Public Property FtpPassiveMode As Boolean = True
    Public Property CredentialsEncrypted As Boolean

    Public Property AccountId As String Implements IDropboxSettings.AccountId
    Public Property AccountName As String Implements IDropboxSettings.AccountName
    Public Property AccountEmail As String Implements IDropboxSettings.AccountEmail
    Public Property AccessToken As String Implements IDropboxSettings.AccessToken
    Public Property RefreshToken As String Implements IDropboxSettings.RefreshToken
    Public Property TokenExpiryUtc As Date Implements IDropboxSettings.TokenExpiryUtc
    Public Property DropboxPath As String = "" Implements IDropboxSettings.DropboxPath
    Public Property Cursor As String Implements IDropboxSettings.Cursor

    Public Property LogsLastSentDateTime As Date?
    Public Property LogsLastSentBy As String

    ''' <summary>
    ''' Whether the settings offer more than one file path and a related suffix (a clock's simulcast logs offer neither).
    ''' </summary>
    Public Property SupportsMultipleFilePaths As Boolean = True
    Public Property RelatedSuffixEnabled As Boolean = True

    ''' <summary>
    ''' Simulcast import: each simulcast slot takes the file's item at its own position among the hour's
    ''' items, so locally scheduled items use up file entries too.
    ''' </summary>
    Public Property SkipLocallyScheduledSimulcastItems As Boolean
    ''' <summary>
    ''' Simulcast import: the slot takes the scheduling attributes of the file's item.
    ''' </summary>
    Public Property PreserveSchedulingAttributes As Boolean

    ''' <summary>
    ''' Items of the simulcast files read so far, by the sequence base of their hour.
    ''' </summary>
    Private ReadOnly _SimulcastImports As New Concurrent.ConcurrentDictionary(Of Integer, List(Of LogItem))

    <JsonIgnore> Public ReadOnly Property HasFilePath As Boolean
        Get
            Return Not String.IsNullOrWhiteSpace(FirstFilePath)
        End Get
    End Property

    ''' <summary>
    ''' Points a location read from settings (such as a clock's simulcast logs) at the database
    ''' and station whose files it names.
    ''' </summary>
    Public Sub SetMyriadDatabaseStation(myriadDatabase As MyriadDatabase, stationId As Integer)
        _MyriadDatabase = myriadDatabase
        Me.StationId = stationId
    End Sub

    Public Sub SetLogsLastSent(sentDateTime As Date, sentBy As String)
        LogsLastSentDateTime = sentDateTime
        LogsLastSentBy = sentBy
    End Sub

    ''' <summary>
    ''' The names of the file for the day of fileDateTime as given, with no time conversion: a full
    ''' path for folders, an ftp:// address for FTP and a path from the Dropbox root for Dropbox.
    ''' </summary>
    Public Function GetFilenames(fileDateTime As Date) As List(Of String)
        Return GetFilenamesWithSuffix(fileDateTime, Suffix)
    End Function

    ''' <summary>
    ''' The names of the related files (RelatedSuffix) for the day of fileDateTime; none when the
    ''' location has no related suffix.
    ''' </summary>
    Public Function GetRelatedFilenames(fileDateTime As Date) As List(Of String)
        If String.IsNullOrWhiteSpace(RelatedSuffix) Then Return New List(Of String)
        Return GetFilenamesWithSuffix(fileDateTime, RelatedSuffix)
    End Function

    ''' <summary>
    ''' The names of the log files for a local date and time, after UseUTCForFilenames and the
    ''' hour offset are applied, with the related files after them when asked for.
    ''' </summary>
    Public Function GetLogFilenames(localDateTime As Date, includeRelatedFiles As Boolean) As List(Of String)
        Dim fileDateTime As Date = GetFileDateTime(localDateTime)
        Dim filenames As List(Of String) = GetFilenames(fileDateTime)
        If includeRelatedFiles Then filenames.AddRange(GetRelatedFilenames(fileDateTime))
        Return filenames
    End Function

    Public Function GetLogFilePath(localDateTime As Date) As String
        Return GetLogFilenames(localDateTime, False).FirstOrDefault()
    End Function

    ''' <summary>
    ''' Reads a simulcast log file (named for fileDate) and keeps its items by hour, for GetSimulcastImport.
    ''' </summary>
    Public Sub ReadSimulcastImports(fileName As String, fileDate As Date, progress As ProgressItem)
        If String.IsNullOrWhiteSpace(fileName) OrElse Not File.Exists(fileName) Then Exit Sub
        Dim logFile As New ScheduledLogFile(_MyriadDatabase, StationId, MediaFieldIsExternalReference) With {
            .ReadMediaItemsFromDatabase = _MyriadDatabase IsNot Nothing, .PreserveSchedulingAttributes = PreserveSchedulingAttributes,
            .TreatLogFileTimesAsUtc = UseUTCForFilenames}
        If progress IsNot Nothing Then progress.Caption = Path.GetFileName(fileName)
        If Not logFile.LoadFileAsync(fileName, fileDate.Date, True, ScheduledLogFile.LoadPeriodEnum.All).GetAwaiter().GetResult() Then Exit Sub
        For Each hourItems In logFile.LogItems.GroupBy(Function(li) li.SequenceBase)
            _SimulcastImports(hourItems.Key) = hourItems.ToList()
        Next
        If progress IsNot Nothing Then progress.Progress = 100
    End Sub

    ''' <summary>
    ''' The items read by ReadSimulcastImports for the hour named by fileHourDateTime (file time, as
    ''' GetLogFilenames takes it); Nothing when none were read.
    ''' </summary>
    Public Function GetSimulcastImport(fileHourDateTime As Date) As List(Of LogItem)
        Dim hourUtc As Date = If(UseUTCForFilenames, fileHourDateTime, fileHourDateTime.ToUniversalTime())
        Dim items As List(Of LogItem) = Nothing
        _SimulcastImports.TryGetValue(LogItemSequence.GetSequenceBaseFromUtcDateTime(hourUtc), items)
        Return items
    End Function

    ''' <summary>
    ''' Works out from a file's name (prefix, date format, suffix or related suffix) the UTC date and
    ''' time it was named for; False when the name does not fit.
    ''' </summary>
    Public Function TryResolveFileDate(fileName As String, ByRef resolvedDateTimeUtc As Date) As Boolean
        Dim name As String = Path.GetFileName(If(fileName, ""))
        If Not name.StartsWith(If(Prefix, ""), StringComparison.OrdinalIgnoreCase) Then Return False
        name = name.Substring(If(Prefix, "").Length)
        Dim matched As Boolean = False
        For Each fileSuffix In {Suffix, RelatedSuffix}
            If Not String.IsNullOrEmpty(fileSuffix) AndAlso name.EndsWith(fileSuffix, StringComparison.OrdinalIgnoreCase) Then
                name = name.Substring(0, name.Length - fileSuffix.Length)
                matched = True
                Exit For
            End If
        Next
        If Not matched AndAlso Not String.IsNullOrEmpty(Suffix) Then Return False
        Dim fileDateTime As Date
        If Not Date.TryParseExact(name, FilenameFormat, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, fileDateTime) Then Return False
        If UseHourOffset Then fileDateTime = fileDateTime.AddHours(-HourOffset)
        resolvedDateTimeUtc = If(UseUTCForFilenames, Date.SpecifyKind(fileDateTime, DateTimeKind.Utc), Date.SpecifyKind(fileDateTime, DateTimeKind.Local).ToUniversalTime())
        Return True
    End Function

    Private Function GetFileDateTime(localDateTime As Date) As Date
        Dim fileDateTime As Date = If(UseUTCForFilenames, localDateTime.ToUniversalTime(), localDateTime)
        If UseHourOffset Then fileDateTime = fileDateTime.AddHours(HourOffset)
        Return fileDateTime
    End Function

    Private Function GetFilenamesWithSuffix(fileDateTime As Date, fileSuffix As String) As List(Of String)
        Dim filename As String = If(Prefix, "") & If(String.IsNullOrEmpty(FilenameFormat), "", fileDateTime.ToString(FilenameFormat, Globalization.CultureInfo.InvariantCulture)) & If(fileSuffix, "")
        Dim filenames As New List(Of String)
        Select Case LocationType
            Case LocationTypeEnum.FTP
                Dim host As String = If(FtpHost, "").Trim()
                If Not host.StartsWith("ftp://", StringComparison.OrdinalIgnoreCase) Then host = "ftp://" & host
                ' The host may carry the folder, as in ftp.example.com/logs/0002.
                filenames.Add(host.TrimEnd("/"c) & "/" & filename)
            Case LocationTypeEnum.Dropbox
                filenames.Add("/" & If(DropboxPath, "").Replace("\", "/").Trim("/"c) & If(String.IsNullOrWhiteSpace(DropboxPath), "", "/") & filename)
            Case Else
                filenames.Add(Path.Combine(GetFolder(), filename))
        End Select
        Return filenames
    End Function

    ''' <summary>
    ''' A relative folder is taken from the database's data folder, such as Logs\Main.
    ''' </summary>
    Private Function GetFolder() As String
        Dim folder As String = If(FirstFilePath, "")
        If Not Path.IsPathRooted(folder) Then
            Dim dataFolder As String = _MyriadDatabase?.FileLocations?.Data
            If Not String.IsNullOrEmpty(dataFolder) Then folder = Path.Combine(dataFolder, folder)
        End If
        Return folder
    End Function

    ''' <summary>
    ''' Tidies what was entered: trims the names and paths and makes the suffixes start with a dot.
    ''' </summary>
    Public Sub ValidateSettings()
        FirstFilePath = If(FirstFilePath, "").Trim()
        Prefix = If(Prefix, "").Trim()
        FilenameFormat = If(FilenameFormat, "").Trim()
        Suffix = WithLeadingDot(Suffix)
        RelatedSuffix = WithLeadingDot(RelatedSuffix)
        FtpHost = If(FtpHost, "").Trim()
        FtpUsername = If(FtpUsername, "").Trim()
        DropboxPath = If(DropboxPath, "").Trim()
    End Sub

    Private Shared Function WithLeadingDot(value As String) As String
        value = If(value, "").Trim()
        If value > "" AndAlso Not value.StartsWith(".") Then value = "." & value
        Return value
    End Function

    ''' <summary>
    ''' Encrypts the FTP password once; a second call does nothing.
    ''' </summary>
    Public Sub EncryptCredentials()
        If CredentialsEncrypted Then Exit Sub
        FtpPassword = CryptoAES.Encrypt(FtpPassword, CRYPTO_PASSWORD, CRYPTO_SALT, CRYPTO_INIT_VECTOR)
        CredentialsEncrypted = True
    End Sub

    ''' <summary>
    ''' Decrypts the FTP password when it is encrypted. A password that cannot be decrypted is
    ''' left encrypted.
    ''' </summary>
    Public Sub DecryptCredentials()
        If Not CredentialsEncrypted Then Exit Sub
        Try
            FtpPassword = CryptoAES.Decrypt(FtpPassword, CRYPTO_PASSWORD, CRYPTO_SALT, CRYPTO_INIT_VECTOR)
            CredentialsEncrypted = False
        Catch ex As Exception
        End Try
    End Sub

    Public Overrides Function Equals(obj As Object) As Boolean
        Dim other As LogFilesLocation = TryCast(obj, LogFilesLocation)
        If other Is Nothing Then Return False
        Return JsonConvert.SerializeObject(Me) = JsonConvert.SerializeObject(other)
    End Function

    Public Overrides Function GetHashCode() As Integer
        Return JsonConvert.SerializeObject(Me).GetHashCode()
    End Function

End Class
