' Holds the persisted settings for one importer group: which of six source kinds to fetch from
' (local files, FTP, HTTP, podcast feed, Dropbox or OneDrive), when to check, how source file
' names map to destination media IDs or a directory, and which item details to override on import.
' Every writable property raises PropertyChanged only when its value actually changes, and many
' also raise notices for the read-only display properties built from them (location, example file
' name, check time, destination summary). Changing SourceType or SourceFileSelectionType adjusts
' dependent settings through their own setters, so those changes are announced too. After JSON
' loading, OnDeserialized converts legacy percentage normalise levels into decibels when only the
' legacy values were present. Passwords are encrypted and decrypted in place, with
' CredentialsEncrypted recording which form Password currently holds.
Imports GaldeLio.Common6
Imports System.ComponentModel
Imports GaldeLio.MyriadCore6.CoreClasses
Imports System.Runtime.Serialization
Imports Newtonsoft.Json
Imports GaldeLio.MyriadCore6
Imports GaldeLio.IlmClient
Imports GaldeLio.Multimedia6
Imports System.Drawing
Imports GaldeLio.MyriadMediaEngineCore6

Namespace ImporterGroups

    ''' <summary>
    ''' Serializable so the whole settings graph can be stored; JSON shape is steered by the
    ''' Newtonsoft attributes on individual members. Implementing IDropboxSettings lets the Dropbox
    ''' account and token properties below be handed to any code that works against that interface.
    ''' </summary>
    <Serializable>
    Public Class GroupSettings
        Implements IDropboxSettings, INotifyPropertyChanged

        ''' <summary>
        ''' Selects the source location property that SourceLocationDescription and
        ''' ExampleSourceFilename read. SourceType is written to JSON by member name through
        ''' StringEnumConverter, so renaming a member stops older saved settings from loading that
        ''' value. The Description texts serve as display labels.
        ''' </summary>
        Public Enum SourceTypeEnum
            <Description("Local or Network File location")> Files
            <Description("FTP Server")> FTP
            <Description("HTTP Url")> HTTP
            <Description("Latest episode from a Podcast feed")> Podcast
            <Description("Files from a Dropbox account")> Dropbox
            <Description("Files from a OneDrive account")> OneDrive
        End Enum

        ''' <summary>
        ''' Chooses which timing value CheckTimeDescription reads: CheckInterval for Periodic,
        ''' CheckAtHourly for SpecificTimeHourly, and CheckAtDaily for SpecificTimeDaily.
        ''' </summary>
        Public Enum CheckTypeEnum
            Periodic
            SpecificTimeHourly
            SpecificTimeDaily
        End Enum

        ''' <summary>
        ''' Stored with the group and not read anywhere in this class.
        ''' </summary>
        Public Enum DownloadConstraintEnum
            NewOrChanged
            Everything
        End Enum

        ''' <summary>
        ''' DestinationMediaSummary formats one ID, a start-end pair, or the database-range text
        ''' depending on this value. SourceFileSelectionType's setter moves UseDatabaseRanges to
        ''' SpecificMediaRange when IDs come from file names.
        ''' </summary>
        Public Enum DestinationMediaRangeTypeEnum
            <Description("Use a specific ID")> SpecificMediaId
            <Description("Use the database ranges")> UseDatabaseRanges
            <Description("Into a specific range of Media IDs")> SpecificMediaRange
        End Enum

        ''' <summary>
        ''' SpecificFileOnly matches SpecificSourceFilename exactly. The other two modes build a
        ''' "prefix*suffix" wildcard pattern in GetSourceFilenamePattern. FilesStartingWithMediaId
        ''' also drives the ID layout shown by ExampleSourceFilename.
        ''' </summary>
        Public Enum SourceFileSelectionTypeEnum
            SpecificFileOnly
            FilesStartingWithMediaId
            AnyFile
        End Enum

        ''' <summary>
        ''' The default is ClearArchiveFlag. The SourceType setter switches FTP to DeleteFile and
        ''' switches Podcast, Dropbox and OneDrive to None; HTTP and Files leave the current value
        ''' alone.
        ''' </summary>
        Public Enum PostImportActionEnum
            ClearArchiveFlag
            DeleteFile
            None
        End Enum

        ''' <summary>
        ''' The group defaults to InhibitScheduling, set by the field initializer of AllowSchedule.
        ''' </summary>
        Public Enum AllowScheduleOptionsEnum
            InhibitScheduling
            UseExisting
            AllowScheduling
        End Enum

        ''' <summary>
        ''' Selects which of OverrideExtroAbsolute and OverrideExtroRelative carries the extro
        ''' override; None, the default, selects neither.
        ''' </summary>
        Public Enum OverrideExtroTypeEnum
            None
            Absolute
            Relative
        End Enum

        ''' <summary>
        ''' NonSerialized keeps subscribed handlers, often UI objects, out of the serialized graph,
        ''' so storing the settings never tries to serialize whoever is listening.
        ''' </summary>
        <NonSerialized>
        Public Event PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Raises the event without comparing old and new values; each setter does that check first
        ''' and then calls this once per affected property name. Protected Friend lets derived
        ''' classes and the same assembly announce their own derived properties the same way.
        ''' </summary>
        Protected Friend Sub NotifyPropertyChanged(propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub

        <OnDeserializing>
        Private Sub OnDeserializing(context As StreamingContext)

        End Sub

        ''' <summary>
        ''' Runs after a JSON load has assigned every stored property. The two flags record which
        ''' normalise setters ran during that load.
        ''' </summary>
        <OnDeserialized()>
        Private Sub OnDeserialized(context As StreamingContext)
            ' Conversion happens only when the stored data supplied the legacy percentage levels
            ' and no dB levels. When dB values were present, they win and the legacy numbers are
            ' ignored.
            If _LegacyNormaliseSet AndAlso Not _DbNormaliseSet Then
                ' Each percentage becomes a dB value rounded to a whole decibel. Going through the
                ' dB setters also overwrites the percentage fields with the value converted back,
                ' so both forms agree afterwards, and it sets _DbNormaliseSet as well.
                NormaliseLevelPeakdB = Math.Round(MultimediaApi.ConvertPercentageToDecibels(NormaliseLevelPeak), 0)
                NormaliseLevelRMSdB = Math.Round(MultimediaApi.ConvertPercentageToDecibels(NormaliseLevelRMS), 0)
            End If

        End Sub

        ''' <summary>
        ''' Newtonsoft calls this for errors raised while reading this object. Only a failure on
        ''' DestinationMediaItemType, for example a stored enum name that DestinationTypeEnum does
        ''' not contain, is marked handled. That property then keeps its BasicMediaItem default and
        ''' loading carries on.
        ''' </summary>
        <Newtonsoft.Json.Serialization.OnError()> Private Sub OnError(context As StreamingContext, e As Newtonsoft.Json.Serialization.ErrorContext)

            ' The OriginalObject test limits the swallowing to errors raised on this instance
            ' itself; errors from nested objects that bubble up here still propagate.
            If e.OriginalObject Is Me AndAlso e.Member = "DestinationMediaItemType" Then
                e.Handled = True
            End If
        End Sub

        ''' <summary>
        ''' Overridable view state persisted alongside the settings. It has no effect on how the
        ''' group imports.
        ''' </summary>
        Public Overridable Property IsCollapsed() As Boolean
            Get
                Return _IsCollapsed
            End Get
            Set(value As Boolean)
                If Not _IsCollapsed.Equals(value) Then
                    _IsCollapsed = value
                    NotifyPropertyChanged("IsCollapsed")
                End If
            End Set
        End Property
        Private _IsCollapsed As Boolean = False

        ''' <summary>
        ''' Overridable timing mode; the value is read by CheckTimeDescription.
        ''' </summary>
        Public Overridable Property CheckType() As CheckTypeEnum
            Get
                Return _CheckType
            End Get
            Set(value As CheckTypeEnum)
                If Not _CheckType.Equals(value) Then
                    _CheckType = value
                    ' CheckTimeDescription switches on this value, so a bound description has to
                    ' be refreshed whenever the mode changes.
                    NotifyPropertyChanged("CheckType")
                    NotifyPropertyChanged("CheckTimeDescription")
                End If
            End Set
        End Property
        <DefaultValue(SourceTypeEnum.Files)>
        <JsonConverter(GetType(Newtonsoft.Json.Converters.StringEnumConverter))>
        Private _CheckType As CheckTypeEnum = CheckTypeEnum.Periodic

        <DefaultValue(SourceTypeEnum.Files)>
        <JsonConverter(GetType(Newtonsoft.Json.Converters.StringEnumConverter))>
        Public Property SourceType() As SourceTypeEnum
            Get
                Return _SourceType
            End Get
            Set(value As SourceTypeEnum)
                ' Per-source defaults apply only on a real change and are written through the
                ' public setters, so each of them raises its own notification. These side effects
                ' also fire while saved settings are loading. A stored RequiresCredentials,
                ' IncludeSubDirectories or PostImportAction value therefore survives only if it is
                ' assigned after SourceType.
                If Not _SourceType.Equals(value) Then
                    _SourceType = value
                    NotifyPropertyChanged("SourceType")
                    Select Case _SourceType
                        ' HTTP sources keep whatever credential, subfolder and post-import
                        ' settings were already in place.
                        Case = SourceTypeEnum.HTTP

                        ' Local or network paths get no login and recursive scanning; the
                        ' post-import action is left unchanged.
                        Case = SourceTypeEnum.Files
                            RequiresCredentials = False
                            IncludeSubDirectories = True

                        ' FTP turns credentials on and removes each file from the server after
                        ' import. IncludeSubDirectories is left as it was.
                        Case = SourceTypeEnum.FTP
                            RequiresCredentials = True
                            PostImportAction = PostImportActionEnum.DeleteFile

                        ' A podcast feed has no folder tree and needs no login, and the downloaded
                        ' episode is left in place.
                        Case = SourceTypeEnum.Podcast
                            RequiresCredentials = False
                            IncludeSubDirectories = False
                            PostImportAction = PostImportActionEnum.None

                        ' The Dropbox and OneDrive branches set the same values. Credentials are
                        ' off here because these sources authenticate through the token properties
                        ' further down.
                        Case = SourceTypeEnum.Dropbox
                            RequiresCredentials = False
                            PostImportAction = PostImportActionEnum.None

                        Case = SourceTypeEnum.OneDrive
                            RequiresCredentials = False
                            PostImportAction = PostImportActionEnum.None
                    End Select
                End If
            End Set
        End Property
        Private _SourceType As SourceTypeEnum

        ''' <summary>
        ''' FileSourcePath feeds SourceLocationDescription for Files, hence the second notice.
        ''' </summary>
        Public Property FileSourcePath() As String
            Get
                Return _FileSourcePath
            End Get
            Set(ByVal value As String)
                ' The null test on the current field avoids calling Equals on Nothing. A field
                ' that is Nothing always takes the new value and raises a notice, even when the
                ' new value is also Nothing. The same test guards every string setter below.
                If (_FileSourcePath Is Nothing) OrElse Not _FileSourcePath.Equals(value) Then
                    _FileSourcePath = value
                    NotifyPropertyChanged("FileSourcePath")
                    NotifyPropertyChanged("SourceLocationDescription")
                End If
            End Set
        End Property
        Private _FileSourcePath As String = ""

        ''' <summary>
        ''' Obsolete with error=True, so no code can compile against it. The getter always returns
        ''' Nothing, while the setter still lets a serializer feed an older saved URI into
        ''' FileSourcePath.
        ''' </summary>
        <Obsolete("Use FileSourcePath instead", True)>
        Public Property SourceBaseUri() As Uri
            Get
                Return Nothing
            End Get
            Set(value As Uri)
                ' In Visual Basic string comparison, Nothing compares equal to "", so this copy
                ' happens only while FileSourcePath is empty or Nothing. A path already set is
                ' never replaced, and any exception from the assignment is swallowed.
                If value IsNot Nothing AndAlso value.OriginalString IsNot Nothing AndAlso FileSourcePath <= "" Then
                    Try
                        FileSourcePath = value.OriginalString
                    Catch ex As Exception

                    End Try
                End If
            End Set
        End Property

        ''' <summary>
        ''' FtpSourcePath must be an absolute URI string, because SourceLocationDescription passes
        ''' it to the Uri constructor for FTP groups.
        ''' </summary>
        Public Property FtpSourcePath() As String
            Get
                Return _FtpSourcePath
            End Get
            Set(ByVal value As String)
                If (_FtpSourcePath Is Nothing) OrElse Not _FtpSourcePath.Equals(value) Then
                    _FtpSourcePath = value
                    NotifyPropertyChanged("FtpSourcePath")
                    NotifyPropertyChanged("SourceLocationDescription")
                End If
            End Set
        End Property
        Private _FtpSourcePath As String

        Public Property DownloadConstraint() As DownloadConstraintEnum
            Get
                Return _DownloadConstraint
            End Get
            Set(value As DownloadConstraintEnum)
                If Not _DownloadConstraint.Equals(value) Then
                    _DownloadConstraint = value
                    NotifyPropertyChanged("DownloadConstraint")
                End If
            End Set
        End Property
        Private _DownloadConstraint As DownloadConstraintEnum = DownloadConstraintEnum.NewOrChanged

        ''' <summary>
        ''' HttpSourcePath is parsed as a Uri both by SourceLocationDescription and by
        ''' ExampleSourceFilename, so it needs to be an absolute URL including the file name.
        ''' </summary>
        Public Property HttpSourcePath() As String
            Get
                Return _HttpSourcePath
            End Get
            Set(ByVal value As String)
                If (_HttpSourcePath Is Nothing) OrElse Not _HttpSourcePath.Equals(value) Then
                    _HttpSourcePath = value
                    NotifyPropertyChanged("HttpSourcePath")
                    NotifyPropertyChanged("SourceLocationDescription")
                End If
            End Set
        End Property
        Private _HttpSourcePath As String

        ''' <summary>
        ''' Returned unchanged by SourceLocationDescription for podcast groups.
        ''' </summary>
        Public Property PodcastSourcePath() As String
            Get
                Return _PodcastSourcePath
            End Get
            Set(ByVal value As String)
                If (_PodcastSourcePath Is Nothing) OrElse Not _PodcastSourcePath.Equals(value) Then
                    _PodcastSourcePath = value
                    NotifyPropertyChanged("PodcastSourcePath")
                    NotifyPropertyChanged("SourceLocationDescription")
                End If
            End Set
        End Property
        Private _PodcastSourcePath As String

        ''' <summary>
        ''' Satisfies IDropboxSettings.DropboxPath and is shown with a "Dropbox: " prefix in
        ''' SourceLocationDescription.
        ''' </summary>
        Public Property DropboxPath() As String Implements IDropboxSettings.DropboxPath
            Get
                Return _DropboxPath
            End Get
            Set(ByVal value As String)
                If (_DropboxPath Is Nothing) OrElse Not _DropboxPath.Equals(value) Then
                    _DropboxPath = value
                    NotifyPropertyChanged("DropboxPath")
                    NotifyPropertyChanged("SourceLocationDescription")
                End If
            End Set
        End Property
        Private _DropboxPath As String

        ''' <summary>
        ''' Computed from SourceType and the matching path property, and left out of JSON. Any
        ''' exception inside the getter is turned into an "Error: " string rather than being thrown.
        ''' </summary>
        <JsonIgnoreAttribute>
        Public ReadOnly Property SourceLocationDescription() As String
            Get
                Try
                    Select Case SourceType
                        Case SourceTypeEnum.Files
                            ' Local paths are returned exactly as entered, with no parsing.
                            Return FileSourcePath

                        Case SourceTypeEnum.FTP
                            ' Parsing only validates the text: OriginalString gives back the input
                            ' unchanged. A relative, malformed or Nothing path throws instead, and
                            ' the catch below turns that into the error string.
                            Dim ftpUri As New Uri(Me.FtpSourcePath)
                            Return ftpUri.OriginalString

                        Case SourceTypeEnum.HTTP
                            Dim httpUri As New Uri(Me.HttpSourcePath)
                            Return httpUri.AbsoluteUri.ToString.Substring(0, httpUri.AbsoluteUri.LastIndexOf("/"))

                        Case SourceTypeEnum.Podcast
                            Return Me.PodcastSourcePath

                        Case SourceTypeEnum.Dropbox
                            Return "Dropbox: " & DropboxPath

                        Case SourceTypeEnum.OneDrive
                            Return "OneDrive: " & OneDrivePath

                        Case Else
                            ' Reached only for a SourceType value outside the six defined members.
                            Return Nothing
                    End Select
                Catch ex As Exception
                    ' Callers, typically a binding, get readable text instead of an exception.
                    Return "Error: " & ex.ToString
                End Try
            End Get
        End Property

        ''' <summary>
        ''' Normally set by the SourceType setter, but it can still be changed directly afterwards.
        ''' </summary>
        Public Property RequiresCredentials() As Boolean
            Get
                Return _RequiresCredentials
            End Get
            Set(ByVal value As Boolean)
                If Not _RequiresCredentials.Equals(value) Then
                    _RequiresCredentials = value
                    NotifyPropertyChanged("RequiresCredentials")
                End If
            End Set
        End Property
        Private _RequiresCredentials As Boolean

        Public Property Username() As String
            Get
                Return _Username
            End Get
            Set(ByVal value As String)
                If (_Username Is Nothing) OrElse Not _Username.Equals(value) Then
                    _Username = value
                    NotifyPropertyChanged("Username")
                End If
            End Set
        End Property
        Private _Username As String

        ''' <summary>
        ''' Holds plain text or ciphertext depending on CredentialsEncrypted. EncryptCredentials and
        ''' DecryptCredentials replace the value in place through this setter.
        ''' </summary>
        Public Property Password() As String
            Get
                Return _Password
            End Get
            Set(ByVal value As String)
                If (_Password Is Nothing) OrElse Not _Password.Equals(value) Then
                    _Password = value
                    NotifyPropertyChanged("Password")
                End If
            End Set
        End Property
        ''' <summary>
        ''' IgnoreAndPopulate leaves the flag out of JSON while it is False and fills in False when
        ''' it is missing. Settings saved without the flag are therefore read as holding a
        ''' plain-text password.
        ''' </summary>
        <JsonPropertyAttribute(DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
        Public Property CredentialsEncrypted() As Boolean
            Get
                Return _CredentialsEncrypted
            End Get
            Set(ByVal value As Boolean)
                If Not _CredentialsEncrypted.Equals(value) Then
                    _CredentialsEncrypted = value
                    NotifyPropertyChanged("CredentialsEncrypted")
                End If
            End Set
        End Property
        Private _Password As String
        Private _CredentialsEncrypted As Boolean

        ''' <summary>
        ''' Encrypts only when the flag says the password is plain, so repeated calls never encrypt
        ''' twice. Password is replaced first and the flag is set only after the encrypted text has
        ''' been stored. If the CryptoAES call throws, the exception is swallowed and both Password
        ''' and the flag stay unchanged.
        ''' </summary>
        Public Sub EncryptCredentials()
            If Not CredentialsEncrypted Then
                Try
                    ' The key, salt and IV strings passed here must be exactly the ones
                    ' DecryptCredentials passes, or the round trip will not restore the original
                    ' text.
                    Dim encrypted = CryptoAES.Encrypt(Password, "<ENCRYPTION_KEY>", "<ENCRYPTION_SALT>", "<ENCRYPTION_IV>")
                    Password = encrypted
                    CredentialsEncrypted = True
                    Exit Sub
                Catch ex As Exception

                End Try
            End If
        End Sub

        ''' <summary>
        ''' The mirror of EncryptCredentials: it acts only while the flag is set, restores the plain
        ''' password, then clears the flag. On failure both Password and the flag are left as they
        ''' were.
        ''' </summary>
        Public Sub DecryptCredentials()
            If CredentialsEncrypted Then
                Try
                    Dim decrypted = CryptoAES.Decrypt(Password, "<ENCRYPTION_KEY>", "<ENCRYPTION_SALT>", "<ENCRYPTION_IV>")
                    Password = decrypted
                    CredentialsEncrypted = False
                    Exit Sub
                Catch ex As Exception

                End Try
            End If
        End Sub

        ''' <summary>
        ''' Satisfies IDropboxSettings.Cursor. The backing field is named after Dropbox, but the
        ''' change notice uses the interface name "Cursor".
        ''' </summary>
        Public Property Cursor() As String Implements IDropboxSettings.Cursor
            Get
                Return _DropboxCursor
            End Get
            Set(value As String)
                If (_DropboxCursor Is Nothing) OrElse Not _DropboxCursor.Equals(value) Then
                    _DropboxCursor = value
                    NotifyPropertyChanged("Cursor")
                End If
            End Set
        End Property
        Private _DropboxCursor As String

        ''' <summary>
        ''' Dropbox access token kept for the interface. ClearCredentials empties it together with
        ''' the refresh token, cursor and account fields.
        ''' </summary>
        Public Property AccessToken() As String Implements IDropboxSettings.AccessToken
            Get
                Return _DropboxAccessToken
            End Get
            Set(value As String)
                If (_DropboxAccessToken Is Nothing) OrElse Not _DropboxAccessToken.Equals(value) Then
                    _DropboxAccessToken = value
                    NotifyPropertyChanged("AccessToken")
                End If
            End Set
        End Property
        Private _DropboxAccessToken As String

        Public Property RefreshToken() As String Implements IDropboxSettings.RefreshToken
            Get
                Return _DropboxRefreshToken
            End Get
            Set(value As String)
                If (_DropboxRefreshToken Is Nothing) OrElse Not _DropboxRefreshToken.Equals(value) Then
                    _DropboxRefreshToken = value
                    NotifyPropertyChanged("RefreshToken")
                End If
            End Set
        End Property
        Private _DropboxRefreshToken As String

        ''' <summary>
        ''' Date is a value type, so an unset expiry is Date.MinValue; ClearCredentials assigns
        ''' Nothing, which gives that same value.
        ''' </summary>
        Public Property TokenExpiryUtc() As Date Implements IDropboxSettings.TokenExpiryUtc
            Get
                Return _DropboxTokenExpiryUtc
            End Get
            Set(value As Date)
                If Not _DropboxTokenExpiryUtc.Equals(value) Then
                    _DropboxTokenExpiryUtc = value
                    NotifyPropertyChanged("TokenExpiryUtc")
                End If
            End Set
        End Property
        Private _DropboxTokenExpiryUtc As Date

        Public Property AccountId() As String Implements IDropboxSettings.AccountId
            Get
                Return _DropboxAccountId
            End Get
            Set(value As String)
                If (_DropboxAccountId Is Nothing) OrElse Not _DropboxAccountId.Equals(value) Then
                    _DropboxAccountId = value
                    NotifyPropertyChanged("AccountId")
                End If
            End Set
        End Property
        Private _DropboxAccountId As String

        Public Property AccountName() As String Implements IDropboxSettings.AccountName
            Get
                Return _DropboxAccountName
            End Get
            Set(value As String)
                If (_DropboxAccountName Is Nothing) OrElse Not _DropboxAccountName.Equals(value) Then
                    _DropboxAccountName = value
                    NotifyPropertyChanged("AccountName")
                End If
            End Set
        End Property
        Private _DropboxAccountName As String

        ''' <summary>
        ''' JsonIgnore keeps the address out of saved settings, and unlike the other properties this
        ''' setter raises no change notice.
        ''' </summary>
        <JsonIgnoreAttribute>
        Public Property AccountEmail() As String Implements IDropboxSettings.AccountEmail
            Get
                Return _DropboxEmail
            End Get
            Set(value As String)
                'Ignore this value as it's taken from the token on startup
                _DropboxEmail = value
            End Set
        End Property
        Private _DropboxEmail As String

        ''' <summary>
        ''' The OneDrive account name, token, expiry and path are plain stored values and are not
        ''' part of IDropboxSettings.
        ''' </summary>
        Public Property OneDriveAccountName() As String
            Get
                Return _OneDriveAccountName
            End Get
            Set(value As String)
                If (_OneDriveAccountName Is Nothing) OrElse Not _OneDriveAccountName.Equals(value) Then
                    _OneDriveAccountName = value
                    NotifyPropertyChanged("OneDriveAccountName")
                End If
            End Set
        End Property
        Private _OneDriveAccountName As String

        Public Property OneDriveToken() As String
            Get
                Return _OneDriveToken
            End Get
            Set(value As String)
                If (_OneDriveToken Is Nothing) OrElse Not _OneDriveToken.Equals(value) Then
                    _OneDriveToken = value
                    NotifyPropertyChanged("OneDriveToken")
                End If
            End Set
        End Property
        Private _OneDriveToken As String

        Public Property OneDriveTokenExpiryUtc() As Date
            Get
                Return _OneDriveTokenExpiryUtc
            End Get
            Set(value As Date)
                If Not _OneDriveTokenExpiryUtc.Equals(value) Then
                    _OneDriveTokenExpiryUtc = value
                    NotifyPropertyChanged("OneDriveTokenExpiryUtc")
                End If
            End Set
        End Property
        Private _OneDriveTokenExpiryUtc As Date

        ''' <summary>
        ''' Used by SourceLocationDescription with a "OneDrive: " prefix when SourceType is
        ''' OneDrive.
        ''' </summary>
        Public Property OneDrivePath() As String
            Get
                Return _OneDrivePath
            End Get
            Set(value As String)
                If (_OneDrivePath Is Nothing) OrElse Not _OneDrivePath.Equals(value) Then
                    _OneDrivePath = value
                    NotifyPropertyChanged("OneDrivePath")
                End If
            End Set
        End Property
        Private _OneDrivePath As String

        ''' <summary>
        ''' Resets login details for every source kind at once. With setDetailsToPrompt, Username
        ''' and Password become the literal text "&lt;PROMPT&gt;"; otherwise both are emptied. All
        ''' OneDrive and Dropbox token and account fields are emptied regardless, and both expiry
        ''' dates return to Date.MinValue.
        ''' </summary>
        Public Sub ClearCredentials(setDetailsToPrompt As Boolean)
            If setDetailsToPrompt Then
                Username = "<PROMPT>"
                Password = "<PROMPT>"
            Else
                Username = ""
                Password = ""
            End If
            OneDriveAccountName = ""
            OneDriveToken = ""
            OneDriveTokenExpiryUtc = Nothing
            AccessToken = ""
            AccountId = ""
            AccountName = ""
            RefreshToken = ""
            Cursor = ""
            TokenExpiryUtc = Nothing
        End Sub

        ''' <summary>
        ''' Stored FTP connection option with no effect inside this class.
        ''' </summary>
        Public Property FtpPassiveMode() As Boolean
            Get
                Return _FtpPassiveMode
            End Get
            Set(ByVal value As Boolean)
                If Not _FtpPassiveMode.Equals(value) Then
                    _FtpPassiveMode = value
                    NotifyPropertyChanged("FtpPassiveMode")
                End If
            End Set
        End Property
        Private _FtpPassiveMode As Boolean

        Public Property FtpPort() As Integer
            Get
                Return _FtpPort
            End Get
            Set(ByVal value As Integer)
                If Not _FtpPort.Equals(value) Then
                    _FtpPort = value
                    NotifyPropertyChanged("FtpPort")
                End If
            End Set
        End Property
        ''' <summary>
        ''' 21 is the standard FTP control port, used until the group sets another.
        ''' </summary>
        Private _FtpPort As Integer = 21

        ''' <summary>
        ''' Stored FTP option; like the other connection settings, it is only kept here.
        ''' </summary>
        Public Property FtpExplicitEncryption() As Boolean
            Get
                Return _FtpExplicitEncryption
            End Get
            Set(ByVal value As Boolean)
                If Not _FtpExplicitEncryption.Equals(value) Then
                    _FtpExplicitEncryption = value
                    NotifyPropertyChanged("FtpExplicitEncryption")
                End If
            End Set
        End Property
        Private _FtpExplicitEncryption As Boolean

        ''' <summary>
        ''' Defaults to True, and the SourceType setter reapplies True for Files and False for
        ''' Podcast.
        ''' </summary>
        <DefaultValueAttribute(True)>
        Public Property IncludeSubDirectories() As Boolean
            Get
                Return _IncludeSubDirectories
            End Get
            Set(ByVal value As Boolean)
                If Not _IncludeSubDirectories.Equals(value) Then
                    _IncludeSubDirectories = value
                    NotifyPropertyChanged("IncludeSubDirectories")
                End If
            End Set
        End Property
        Private _IncludeSubDirectories As Boolean = True

        <DefaultValue(SourceFileSelectionTypeEnum.SpecificFileOnly)>
        <JsonConverterAttribute(GetType(Newtonsoft.Json.Converters.StringEnumConverter))>
        Public Property SourceFileSelectionType() As SourceFileSelectionTypeEnum
            Get
                Return _SourceFileSelectionType
            End Get
            Set(ByVal value As SourceFileSelectionTypeEnum)
                ' The incompatibility check runs only when the selection type changes. It is done
                ' before the notifications, so the forced destination change is announced first.
                If Not _SourceFileSelectionType.Equals(value) Then
                    _SourceFileSelectionType = value
                    'Check the destination is compatible
                    If _SourceFileSelectionType = SourceFileSelectionTypeEnum.FilesStartingWithMediaId AndAlso DestinationMediaRangeType = DestinationMediaRangeTypeEnum.UseDatabaseRanges Then
                        DestinationMediaRangeType = DestinationMediaRangeTypeEnum.SpecificMediaRange
                    End If
                    NotifyPropertyChanged("SourceFileSelectionType")
                    NotifyPropertyChanged("ExampleSourceFilename")
                End If
            End Set
        End Property
        Private _SourceFileSelectionType As SourceFileSelectionTypeEnum = SourceFileSelectionTypeEnum.SpecificFileOnly

        ''' <summary>
        ''' The exact name used when SourceFileSelectionType is SpecificFileOnly;
        ''' GetSourceFilenamePattern returns it as is.
        ''' </summary>
        <DefaultValue("")>
        Public Property SpecificSourceFilename() As String
            Get
                Return _SpecificSourceFilename
            End Get
            Set(ByVal value As String)
                If (_SpecificSourceFilename Is Nothing) OrElse Not _SpecificSourceFilename.Equals(value) Then
                    _SpecificSourceFilename = value
                    NotifyPropertyChanged("SpecificSourceFilename")
                End If
            End Set
        End Property
        Private _SpecificSourceFilename As String = ""

        ''' <summary>
        ''' The text placed before the "*" wildcard in GetSourceFilenamePattern and at the front of
        ''' ExampleSourceFilename.
        ''' </summary>
        <DefaultValue("")>
        Public Property SourceFilenamePrefix() As String
            Get
                Return _SourceFilenamePrefix
            End Get
            Set(ByVal value As String)
                If Not _SourceFilenamePrefix.Equals(value) Then
                    _SourceFilenamePrefix = value
                    NotifyPropertyChanged("SourceFilenamePrefix")
                    NotifyPropertyChanged("ExampleSourceFilename")
                End If
            End Set
        End Property
        Private _SourceFilenamePrefix As String = ""

        <DefaultValue("")>
        Public Property SourceFilenameSuffix() As String
            Get
                Return _SourceFilenameSuffix
            End Get
            Set(ByVal value As String)
                If Not _SourceFilenameSuffix.Equals(value) Then
                    _SourceFilenameSuffix = value
                    NotifyPropertyChanged("SourceFilenameSuffix")
                    NotifyPropertyChanged("ExampleSourceFilename")
                End If
            End Set
        End Property
        Private _SourceFilenameSuffix As String = ""

        ''' <summary>
        ''' Chooses whether ExampleSourceFilename shows the media ID at the end of the name or at
        ''' its start.
        ''' </summary>
        Public Property ParseMediaIdFromEnd() As Boolean
            Get
                Return _ParseMediaIdFromEnd
            End Get
            Set(ByVal value As Boolean)
                If Not _ParseMediaIdFromEnd.Equals(value) Then
                    _ParseMediaIdFromEnd = value
                    NotifyPropertyChanged("ParseMediaIdFromEnd")
                    NotifyPropertyChanged("ExampleSourceFilename")
                End If
            End Set
        End Property
        Private _ParseMediaIdFromEnd As Boolean

        ''' <summary>
        ''' Builds a sample name to show beside the selection settings; it is not saved. A source
        ''' type without its own branch, Dropbox or OneDrive, returns the plain pattern from
        ''' GetSourceFilenamePattern.
        ''' </summary>
        <JsonIgnoreAttribute>
        Public ReadOnly Property ExampleSourceFilename() As String
            Get
                Dim exampleText As String
                ' The plain pattern is the starting value. FTP, and Files in AnyFile mode, build
                ' on it.
                exampleText = GetSourceFilenamePattern()

                Select Case SourceType
                    Case SourceTypeEnum.Files
                        Select Case SourceFileSelectionType
                            Case SourceFileSelectionTypeEnum.SpecificFileOnly
                                ' A specific file name is returned as entered, without the
                                ' extension that the other Files modes append.
                                Return exampleText
                            Case SourceFileSelectionTypeEnum.FilesStartingWithMediaId
                                ' ID at the end: prefix, sample title, wildcard, ID, padding, then
                                ' suffix. With prefix "AD", suffix "_v", skip 4 and extensions
                                ' "wav,mp3", this gives "AD Title-Artist*12345xx_v.wav"; the
                                ' padding follows the ID here.
                                If ParseMediaIdFromEnd Then
                                    Dim mediaIdPattern As String = "12345"
                                    If StripNonNumericChars Then
                                        ' The hyphenated sample shows an ID with a non-digit
                                        ' inside it when stripping of non-numeric characters is
                                        ' enabled.
                                        mediaIdPattern = "123-45"
                                    End If
                                    exampleText = $"{Me.SourceFilenamePrefix}"
                                    exampleText &= " Title-Artist*" & mediaIdPattern
                                    If UseSkipFilenameChars And SkipFilenameChars > 0 Then
                                        ' Padding with "x" tops the prefix up to SkipFilenameChars
                                        ' characters. A prefix already that long gets none, so
                                        ' with SkipFilenameChars 2 a prefix "NEWS" adds nothing.
                                        If Me.SourceFilenamePrefix.Length < SkipFilenameChars Then
                                            exampleText &= New String("x"c, SkipFilenameChars - Me.SourceFilenamePrefix.Length)
                                        End If
                                    End If
                                    exampleText &= $"{Me.SourceFilenameSuffix}"
                                Else
                                    ' ID at the start: padded prefix, ID, title, wildcard, suffix.
                                    ' With prefix "AD", no suffix, skip 4 and extensions
                                    ' "wav,mp3", this gives "ADxx12345 Title-Artist*.wav".
                                    Dim mediaIdPattern As String = "12345"
                                    If StripNonNumericChars Then
                                        mediaIdPattern = "123-45"
                                    End If
                                    exampleText = $"{Me.SourceFilenamePrefix}"
                                    If UseSkipFilenameChars And SkipFilenameChars > 0 Then
                                        If exampleText.Length < SkipFilenameChars Then
                                            exampleText &= New String("x"c, SkipFilenameChars - exampleText.Length)
                                        End If
                                    End If
                                    exampleText &= mediaIdPattern & " Title-Artist"
                                    exampleText &= $"*{Me.SourceFilenameSuffix}"
                                End If
                        End Select
                        ' Reached for FilesStartingWithMediaId and AnyFile. AnyFile keeps the
                        ' "prefix*suffix" pattern, so empty prefix and suffix give "*.wav". With
                        ' no extensions listed, the name ends in a bare ".".
                        exampleText &= "."
                        If Me.SourceFilenameExtensions > "" Then
                            ' Only the first comma-separated entry is shown. Split does not trim,
                            ' so the order of the list decides which extension appears.
                            Dim extensions() As String = Split(Me.SourceFilenameExtensions, ",")
                            exampleText &= extensions.FirstOrDefault
                        End If

                    Case SourceTypeEnum.FTP
                        Return exampleText
                    Case SourceTypeEnum.HTTP
                        Dim httpUri As New Uri(Me.HttpSourcePath)
                        exampleText = httpUri.LocalPath.Substring(httpUri.LocalPath.LastIndexOf("/") + 1)
                    Case SourceTypeEnum.Podcast
                        ' A podcast supplies its own episode file, so a localized "not applicable"
                        ' text is shown.
                        exampleText = Localisation.My.Resources.GeneralResources.NotApplicableInitialsText
                End Select

                Return exampleText
            End Get
        End Property

        ''' <summary>
        ''' Gives the name or wildcard pattern for the current selection mode. SpecificFileOnly
        ''' returns SpecificSourceFilename; both other modes return prefix, "*", suffix, so prefix
        ''' "NEWS" and an empty suffix give "NEWS*". Interpolation turns a Nothing part into empty
        ''' text.
        ''' </summary>
        Public Function GetSourceFilenamePattern() As String
            Select Case SourceFileSelectionType
                Case SourceFileSelectionTypeEnum.SpecificFileOnly
                    Return $"{SpecificSourceFilename}"
                Case Else
                    Return $"{SourceFilenamePrefix}*{SourceFilenameSuffix}"
            End Select
        End Function

        ''' <summary>
        ''' A comma-separated list that defaults to "wav,mp3". ExampleSourceFilename reads only its
        ''' first entry.
        ''' </summary>
        <DefaultValue("wav,mp3")>
        Public Property SourceFilenameExtensions() As String
            Get
                Return _SourceFilenameExtensions
            End Get
            Set(ByVal value As String)
                If (_SourceFilenameExtensions Is Nothing) OrElse Not _SourceFilenameExtensions.Equals(value) Then
                    _SourceFilenameExtensions = value
                    NotifyPropertyChanged("SourceFilenameExtensions")
                    NotifyPropertyChanged("ExampleSourceFilename")
                End If
            End Set
        End Property
        Private _SourceFilenameExtensions As String = "wav,mp3"

        ''' <summary>
        ''' The SourceType setter overwrites this value for FTP, Podcast, Dropbox and OneDrive, so a
        ''' value chosen earlier can be replaced when the source kind changes.
        ''' </summary>
        <DefaultValue(PostImportActionEnum.ClearArchiveFlag)>
        Public Property PostImportAction() As PostImportActionEnum
            Get
                Return _PostImportAction
            End Get
            Set(ByVal value As PostImportActionEnum)
                If Not _PostImportAction.Equals(value) Then
                    _PostImportAction = value
                    NotifyPropertyChanged("PostImportAction")
                End If
            End Set
        End Property
        Private _PostImportAction As PostImportActionEnum = PostImportActionEnum.ClearArchiveFlag

        ''' <summary>
        ''' Defaults to True; the value is only stored here.
        ''' </summary>
        <DefaultValueAttribute(True)>
        Public Property MoveFileOnFailure() As Boolean
            Get
                Return _MoveFileOnFailure
            End Get
            Set(ByVal value As Boolean)
                If Not _MoveFileOnFailure.Equals(value) Then
                    _MoveFileOnFailure = value
                    NotifyPropertyChanged("MoveFileOnFailure")
                End If
            End Set
        End Property
        Private _MoveFileOnFailure As Boolean = True

        ''' <summary>
        ''' True when either preserve flag is set. Both of those setters raise a notice for this
        ''' name, so bindings stay current without storing it.
        ''' </summary>
        <JsonIgnoreAttribute>
        Public ReadOnly Property PreserveAnyDetails As Boolean
            Get
                Return PreserveExistingSchedulingDetails Or PreserveExistingDetails
            End Get
        End Property

        ''' <summary>
        ''' When set, CheckTimeDescription appends the minute window built from the two properties
        ''' below.
        ''' </summary>
        Public Property ConstrainCheckToTime() As Boolean
            Get
                Return _ConstrainCheckToTime
            End Get
            Set(ByVal value As Boolean)
                If Not _ConstrainCheckToTime.Equals(value) Then
                    _ConstrainCheckToTime = value
                    NotifyPropertyChanged("ConstrainCheckToTime")
                    NotifyPropertyChanged("CheckTimeDescription")
                End If
            End Set
        End Property
        Private _ConstrainCheckToTime As Boolean

        ''' <summary>
        ''' Minutes within each hour; no range is enforced here. The D2 format in
        ''' CheckTimeDescription pads single digits, so 5 shows as "05".
        ''' </summary>
        Public Property ConstrainCheckFromMin() As Integer
            Get
                Return _ConstrainCheckFromMin
            End Get
            Set(ByVal value As Integer)
                If Not _ConstrainCheckFromMin.Equals(value) Then
                    _ConstrainCheckFromMin = value
                    NotifyPropertyChanged("ConstrainCheckFromMin")
                    NotifyPropertyChanged("CheckTimeDescription")
                End If
            End Set
        End Property
        Private _ConstrainCheckFromMin As Integer

        Public Property ConstrainCheckToMin() As Integer
            Get
                Return _ConstrainCheckToMin
            End Get
            Set(ByVal value As Integer)
                If Not _ConstrainCheckToMin.Equals(value) Then
                    _ConstrainCheckToMin = value
                    NotifyPropertyChanged("ConstrainCheckToMin")
                    NotifyPropertyChanged("CheckTimeDescription")
                End If
            End Set
        End Property
        ''' <summary>
        ''' With From left at 0, this 59 default makes the window cover the whole hour.
        ''' </summary>
        Private _ConstrainCheckToMin As Integer = 59

        ''' <summary>
        ''' Stored only; nothing in this class reads it.
        ''' </summary>
        Public Property StopConstrainedCheckOnSuccess() As Boolean
            Get
                Return _StopConstrainedCheckOnSuccess
            End Get
            Set(ByVal value As Boolean)
                If Not _StopConstrainedCheckOnSuccess.Equals(value) Then
                    _StopConstrainedCheckOnSuccess = value
                    NotifyPropertyChanged("StopConstrainedCheckOnSuccess")
                End If
            End Set
        End Property
        Private _StopConstrainedCheckOnSuccess As Boolean

        ''' <summary>
        ''' Overridable. The one-minute default is described through the single-minute branch of
        ''' CheckTimeDescription.
        ''' </summary>
        Public Overridable Property CheckInterval() As TimeSpan
            Get
                Return _CheckInterval
            End Get
            Set(value As TimeSpan)
                If Not _CheckInterval.Equals(value) Then
                    _CheckInterval = value
                    NotifyPropertyChanged("CheckInterval")
                    NotifyPropertyChanged("CheckTimeDescription")
                End If
            End Set
        End Property
        Private _CheckInterval As TimeSpan = TimeSpan.FromMinutes(1)

        ''' <summary>
        ''' Only the minutes and seconds of this value are meaningful, since the description prints
        ''' it as "mm:ss". The setter also announces the two split properties so both editors
        ''' refresh.
        ''' </summary>
        Public Overridable Property CheckAtHourly() As TimeSpan
            Get
                Return _CheckAtHourly
            End Get
            Set(value As TimeSpan)
                If Not _CheckAtHourly.Equals(value) Then
                    _CheckAtHourly = value
                    NotifyPropertyChanged("CheckAtHourly")
                    NotifyPropertyChanged("CheckAtHourlyMinutes")
                    NotifyPropertyChanged("CheckAtHourlySeconds")
                    NotifyPropertyChanged("CheckTimeDescription")
                End If
            End Set
        End Property
        ''' <summary>
        ''' Defaults to 58 minutes past each hour, shown as "58:00".
        ''' </summary>
        Private _CheckAtHourly As TimeSpan = TimeSpan.FromMinutes(58)

        ''' <summary>
        ''' Exposes the minute part for editing and is not saved, because CheckAtHourly already
        ''' holds it.
        ''' </summary>
        <JsonIgnoreAttribute>
        Public Property CheckAtHourlyMinutes As Integer
            Get
                Return _CheckAtHourly.Minutes
            End Get
            Set(value As Integer)
                If Not _CheckAtHourly.Minutes.Equals(value) Then
                    ' Rebuilding through CheckAtHourly drops any hour part and keeps the seconds.
                    ' TimeSpan carries overflow, so 75 becomes 01:15:00, and this getter then
                    ' reads back 15.
                    CheckAtHourly = New TimeSpan(0, value, _CheckAtHourly.Seconds)
                    NotifyPropertyChanged("CheckAtHourlyMinutes")
                End If
            End Set
        End Property

        <JsonIgnoreAttribute>
        Public Property CheckAtHourlySeconds As Integer
            Get
                Return _CheckAtHourly.Seconds
            End Get
            Set(value As Integer)
                If Not _CheckAtHourly.Seconds.Equals(value) Then
                    ' Keeps the minutes and replaces the seconds; 90 would carry into the minutes
                    ' the same way.
                    CheckAtHourly = New TimeSpan(0, _CheckAtHourly.Minutes, value)
                    NotifyPropertyChanged("CheckAtHourlySeconds")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Time of day for the daily check; the default zero TimeSpan means midnight.
        ''' </summary>
        Public Overridable Property CheckAtDaily() As TimeSpan
            Get
                Return _CheckAtDaily
            End Get
            Set(value As TimeSpan)
                If Not _CheckAtDaily.Equals(value) Then
                    _CheckAtDaily = value
                    NotifyPropertyChanged("CheckAtDaily")
                    NotifyPropertyChanged("CheckTimeDescription")
                End If
            End Set
        End Property
        Private _CheckAtDaily As TimeSpan

        ''' <summary>
        ''' Text for the current timing mode, rebuilt on every read and never saved.
        ''' </summary>
        <JsonIgnoreAttribute>
        Public ReadOnly Property CheckTimeDescription() As String
            Get
                Select Case CheckType
                    Case CheckTypeEnum.Periodic
                        Dim result As String
                        Dim ourStrings As New List(Of String)

                        ' Only the Hours, Minutes and Seconds components are read. Whole days and
                        ' milliseconds add nothing, and a zero interval yields an empty string, or
                        ' just the window text when the time window is enabled.
                        Dim hasHours As Boolean = (CheckInterval.Hours > 0)
                        Dim hasMinutes As Boolean = (CheckInterval.Minutes > 0)
                        Dim hasSeconds As Boolean = (CheckInterval.Seconds > 0)

                        ' The first phrase of each combination uses an "every" resource and the
                        ' later ones use plain value resources, joined by ", ". For example,
                        ' 1:30:00 gives Every1HourText followed by ValueMinutesText formatted with
                        ' 30.
                        If hasHours AndAlso hasMinutes AndAlso hasSeconds Then
                            'H, M, S
                            If CheckInterval.Hours = 1 Then
                                ourStrings.Add(Localisation.My.Resources.DateTimeResources.Every1HourText)
                            Else
                                ourStrings.Add(String.Format(Localisation.My.Resources.DateTimeResources.EveryValueHoursText, CheckInterval.Hours))
                            End If
                            If CheckInterval.Minutes = 1 Then
                                ourStrings.Add(Localisation.My.Resources.DateTimeResources.OneMinuteText)
                            Else
                                ourStrings.Add(String.Format(Localisation.My.Resources.DateTimeResources.ValueMinutesText, CheckInterval.Minutes))
                            End If
                            If CheckInterval.Seconds = 1 Then
                                ourStrings.Add(Localisation.My.Resources.DateTimeResources.OneSecondText)
                            Else
                                ourStrings.Add(String.Format(Localisation.My.Resources.DateTimeResources.ValueSecondsText, CheckInterval.Seconds))
                            End If
                        ElseIf hasHours AndAlso hasMinutes Then
                            'H, M
                            If CheckInterval.Hours = 1 Then
                                ourStrings.Add(Localisation.My.Resources.DateTimeResources.Every1HourText)
                            Else
                                ourStrings.Add(String.Format(Localisation.My.Resources.DateTimeResources.EveryValueHoursText, CheckInterval.Hours))
                            End If
                            If CheckInterval.Minutes = 1 Then
                                ourStrings.Add(Localisation.My.Resources.DateTimeResources.OneMinuteText)
                            Else
                                ourStrings.Add(String.Format(Localisation.My.Resources.DateTimeResources.ValueMinutesText, CheckInterval.Minutes))
                            End If
                        ElseIf hasHours AndAlso hasSeconds Then
                            'H, S
                            If CheckInterval.Hours = 1 Then
                                ourStrings.Add(Localisation.My.Resources.DateTimeResources.Every1HourText)
                            Else
                                ourStrings.Add(String.Format(Localisation.My.Resources.DateTimeResources.EveryValueHoursText, CheckInterval.Hours))
                            End If
                            If CheckInterval.Seconds = 1 Then
                                ourStrings.Add(Localisation.My.Resources.DateTimeResources.OneSecondText)
                            Else
                                ourStrings.Add(String.Format(Localisation.My.Resources.DateTimeResources.ValueSecondsText, CheckInterval.Seconds))
                            End If
                        ElseIf hasMinutes AndAlso hasSeconds Then
                            'M, S
                            If CheckInterval.Minutes = 1 Then
                                ourStrings.Add(Localisation.My.Resources.DateTimeResources.Every1MinuteText)
                            Else
                                ourStrings.Add(String.Format(Localisation.My.Resources.DateTimeResources.EveryValueMinutesText, CheckInterval.Minutes))
                            End If
                            If CheckInterval.Seconds = 1 Then
                                ourStrings.Add(Localisation.My.Resources.DateTimeResources.OneSecondText)
                            Else
                                ourStrings.Add(String.Format(Localisation.My.Resources.DateTimeResources.ValueSecondsText, CheckInterval.Seconds))
                            End If
                        ElseIf hasHours Then
                            'h
                            If CheckInterval.Hours = 1 Then
                                ourStrings.Add(Localisation.My.Resources.DateTimeResources.EveryHourText)
                            Else
                                ourStrings.Add(String.Format(Localisation.My.Resources.DateTimeResources.EveryValueHoursText, CheckInterval.Hours))
                            End If
                        ElseIf hasMinutes Then
                            'm
                            If CheckInterval.Minutes = 1 Then
                                ourStrings.Add(Localisation.My.Resources.DateTimeResources.EveryMinuteText)
                            Else
                                ourStrings.Add(String.Format(Localisation.My.Resources.DateTimeResources.EveryValueMinutesText, CheckInterval.Minutes))
                            End If
                        ElseIf hasSeconds Then
                            's
                            If CheckInterval.Seconds = 1 Then
                                ourStrings.Add(Localisation.My.Resources.DateTimeResources.EverySecondText)
                            Else
                                ourStrings.Add(String.Format(Localisation.My.Resources.DateTimeResources.EveryValueSecondsText, CheckInterval.Seconds))
                            End If

                        End If

                        result = Join(ourStrings.ToArray, ", ")
                        If ConstrainCheckToTime Then
                            ' Produces, for example, ", between HH:05 and HH:20" for From 5 and To
                            ' 20; "HH" is literal text standing for any hour.
                            result &= String.Format(", between HH:{0:D2} and HH:{1:D2}", ConstrainCheckFromMin, ConstrainCheckToMin)
                        End If

                        Return result

                    Case CheckTypeEnum.SpecificTimeDaily
                        ' Formats CheckAtDaily with TimeSpan's default formatting inside the
                        ' localized "once a day" text.
                        Return String.Format(My.Resources.ImporterGroupResources.OnceDayAtText, CheckAtDaily)
                    Case CheckTypeEnum.SpecificTimeHourly
                        ' In a TimeSpan custom format the colon must be escaped; 58 minutes
                        ' formats as "58:00".
                        Return String.Format(My.Resources.ImporterGroupResources.HourlyAt0PastHourText, CheckAtHourly.ToString("mm\:ss"))
                End Select
                ' Returned only if CheckType holds a value outside its three members.
                Return ""
            End Get
        End Property

        ''' <summary>
        ''' Saved by member name. A stored name that fails to read is absorbed by OnError, which
        ''' leaves the BasicMediaItem default in place.
        ''' </summary>
        <DefaultValue(DestinationTypeEnum.BasicMediaItem)>
        <JsonConverter(GetType(Newtonsoft.Json.Converters.StringEnumConverter))>
        Public Property DestinationMediaItemType As DestinationTypeEnum
            Get
                Return _DestinationMediaItemType
            End Get
            Set(value As DestinationTypeEnum)
                If Not _DestinationMediaItemType.Equals(value) Then
                    _DestinationMediaItemType = value
                    NotifyPropertyChanged("DestinationMediaItemType")
                    ' Both derived booleans depend only on this value, so they are announced
                    ' together with it.
                    NotifyPropertyChanged("DestinationIsMediaItemType")
                    NotifyPropertyChanged("DestinationIsDirectory")
                End If
            End Set
        End Property
        Private _DestinationMediaItemType As DestinationTypeEnum = DestinationTypeEnum.BasicMediaItem

        ''' <summary>
        ''' Exactly one of this and DestinationIsDirectory is True for any value: Directory means a
        ''' folder destination, and every other member means a media item.
        ''' </summary>
        <JsonIgnoreAttribute>
        Public ReadOnly Property DestinationIsMediaItemType As Boolean
            Get
                Select Case _DestinationMediaItemType
                    Case DestinationTypeEnum.Directory
                        Return False
                End Select
                Return True
            End Get
        End Property

        <JsonIgnoreAttribute>
        Public ReadOnly Property DestinationIsDirectory As Boolean
            Get
                Select Case _DestinationMediaItemType
                    Case DestinationTypeEnum.Directory
                        Return True
                End Select
                Return False
            End Get
        End Property

        ''' <summary>
        ''' Returned as the destination summary when the destination is a directory.
        ''' </summary>
        Public Property FileDestinationPath() As String
            Get
                Return _FileDestinationPath
            End Get
            Set(ByVal value As String)
                If (_FileDestinationPath Is Nothing) OrElse Not _FileDestinationPath.Equals(value) Then
                    _FileDestinationPath = value
                    NotifyPropertyChanged("FileDestinationPath")
                End If
            End Set
        End Property
        Private _FileDestinationPath As String = ""

        ''' <summary>
        ''' Stored only; no logic in this class reads it.
        ''' </summary>
        Public Property ResetTransportFileItemType() As Boolean
            Get
                Return _ResetTransportFileItemType
            End Get
            Set(ByVal value As Boolean)
                If Not _ResetTransportFileItemType.Equals(value) Then
                    _ResetTransportFileItemType = value
                    NotifyPropertyChanged("ResetTransportFileItemType")
                End If
            End Set
        End Property
        Private _ResetTransportFileItemType As Boolean

        ''' <summary>
        ''' Announces DestinationMediaSummary, whose format depends on this value.
        ''' </summary>
        <DefaultValue(DestinationMediaRangeTypeEnum.SpecificMediaId)>
        <JsonConverterAttribute(GetType(Newtonsoft.Json.Converters.StringEnumConverter))>
        Public Property DestinationMediaRangeType() As DestinationMediaRangeTypeEnum
            Get
                Return _DestinationMediaRangeType
            End Get
            Set(ByVal value As DestinationMediaRangeTypeEnum)
                If Not _DestinationMediaRangeType.Equals(value) Then
                    _DestinationMediaRangeType = value
                    NotifyPropertyChanged("DestinationMediaRangeType")
                    NotifyPropertyChanged("DestinationMediaSummary")
                End If
            End Set
        End Property
        Private _DestinationMediaRangeType As DestinationMediaRangeTypeEnum = DestinationMediaRangeTypeEnum.SpecificMediaId

        ''' <summary>
        ''' Enables the padding logic in ExampleSourceFilename. Padding happens only when this is
        ''' set and SkipFilenameChars is above zero.
        ''' </summary>
        Public Property UseSkipFilenameChars() As Boolean
            Get
                Return _UseSkipFilenameChars
            End Get
            Set(ByVal value As Boolean)
                If Not _UseSkipFilenameChars.Equals(value) Then
                    _UseSkipFilenameChars = value
                    NotifyPropertyChanged("UseSkipFilenameChars")
                    NotifyPropertyChanged("ExampleSourceFilename")
                End If
            End Set
        End Property
        Private _UseSkipFilenameChars As Boolean

        ''' <summary>
        ''' The target length the prefix is padded to with "x" in the example name.
        ''' </summary>
        <DefaultValueAttribute(2)>
        Public Property SkipFilenameChars() As Integer
            Get
                Return _SkipFilenameChars
            End Get
            Set(ByVal value As Integer)
                If Not _SkipFilenameChars.Equals(value) Then
                    _SkipFilenameChars = value
                    NotifyPropertyChanged("SkipFilenameChars")
                    NotifyPropertyChanged("ExampleSourceFilename")
                End If
            End Set
        End Property
        Private _SkipFilenameChars As Integer = 2

        ''' <summary>
        ''' Only changes the sample ID shown in ExampleSourceFilename from "12345" to "123-45".
        ''' </summary>
        Public Property StripNonNumericChars() As Boolean
            Get
                Return _StripNonNumericChars
            End Get
            Set(ByVal value As Boolean)
                If Not _StripNonNumericChars.Equals(value) Then
                    _StripNonNumericChars = value
                    NotifyPropertyChanged("StripNonNumericChars")
                    NotifyPropertyChanged("ExampleSourceFilename")
                End If
            End Set
        End Property
        Private _StripNonNumericChars As Boolean

        ''' <summary>
        ''' The offset flag and OffsetMediaId (default 1000) are stored together; neither is read in
        ''' this class.
        ''' </summary>
        Public Property UseOffsetMediaId() As Boolean
            Get
                Return _UseOffsetMediaId
            End Get
            Set(ByVal value As Boolean)
                If Not _UseOffsetMediaId.Equals(value) Then
                    _UseOffsetMediaId = value
                    NotifyPropertyChanged("UseOffsetMediaId")
                End If
            End Set
        End Property
        Private _UseOffsetMediaId As Boolean

        <DefaultValue(1000)>
        Public Property OffsetMediaId() As Integer
            Get
                Return _OffsetMediaId
            End Get
            Set(ByVal value As Integer)
                If Not _OffsetMediaId.Equals(value) Then
                    _OffsetMediaId = value
                    NotifyPropertyChanged("OffsetMediaId")
                End If
            End Set
        End Property
        Private _OffsetMediaId As Integer = 1000

        Public Property SpecificMediaId() As Integer
            Get
                Return _SpecificMediaId
            End Get
            Set(ByVal value As Integer)
                If Not _SpecificMediaId.Equals(value) Then
                    _SpecificMediaId = value
                    NotifyPropertyChanged("SpecificMediaId")
                    NotifyPropertyChanged("DestinationMediaSummary")
                End If
            End Set
        End Property
        ''' <summary>
        ''' 9001 is also the start of the default 9001-9099 range, so switching between a single ID
        ''' and a range starts from matching numbers.
        ''' </summary>
        Private _SpecificMediaId As Integer = 9001

        Public Property SpecificMediaRangeStartId() As Integer
            Get
                Return _SpecificMediaRangeStartId
            End Get
            Set(ByVal value As Integer)
                If Not _SpecificMediaRangeStartId.Equals(value) Then
                    _SpecificMediaRangeStartId = value
                    NotifyPropertyChanged("SpecificMediaRangeStartId")
                    NotifyPropertyChanged("DestinationMediaSummary")
                End If
            End Set
        End Property
        Private _SpecificMediaRangeStartId As Integer = 9001

        Public Property SpecificMediaRangeEndId() As Integer
            Get
                Return _SpecificMediaRangeEndId
            End Get
            Set(ByVal value As Integer)
                If Not _SpecificMediaRangeEndId.Equals(value) Then
                    _SpecificMediaRangeEndId = value
                    NotifyPropertyChanged("SpecificMediaRangeEndId")
                    NotifyPropertyChanged("DestinationMediaSummary")
                End If
            End Set
        End Property
        Private _SpecificMediaRangeEndId As Integer = 9099

        ''' <summary>
        ''' Text describing where imports land, computed and not saved. Range and ID changes, as
        ''' well as destination type changes, all announce it.
        ''' </summary>
        <JsonIgnoreAttribute>
        Public ReadOnly Property DestinationMediaSummary As String
            Get
                If DestinationIsMediaItemType Then

                    Select Case _DestinationMediaRangeType
                        Case DestinationMediaRangeTypeEnum.SpecificMediaId
                            Return ToInvariantString(_SpecificMediaId)
                        Case DestinationMediaRangeTypeEnum.SpecificMediaRange
                            ' The two range bounds joined by a hyphen, giving "9001-9099" with the
                            ' defaults.
                            Return String.Format("{0}-{1}", ToInvariantString(_SpecificMediaRangeStartId), ToInvariantString(_SpecificMediaRangeEndId))
                        Case Else
                            ' The UseDatabaseRanges branch converts DestinationTypeEnum into the
                            ' item-type enum by its numeric value. The two enums therefore need
                            ' matching numbers for the right type name to appear.
                            Return String.Format(Localisation.My.Resources.GeneralResources.ValueRangeText, MediaEngCoreShared.GetItemTypeName(CType(_DestinationMediaItemType, MyriadItemTypes), ItemDescriptionTypeEnum.SingleLine))
                    End Select

                End If

                If DestinationIsDirectory Then
                    ' A Nothing path is shown as empty text rather than passed through.
                    Return If(FileDestinationPath, "")
                End If

                ' Kept as a fallback, although one of the two checks above is always True.
                Return Localisation.My.Resources.GeneralResources.UnknownText
            End Get
        End Property


        ''' <summary>
        ''' Defaults to True; OverwriteCheckByExtRef below is stored alongside it.
        ''' </summary>
        <DefaultValue(True)>
        Public Property OverwriteDestination() As Boolean
            Get
                Return _OverwriteDestination
            End Get
            Set(ByVal value As Boolean)
                If Not _OverwriteDestination.Equals(value) Then
                    _OverwriteDestination = value
                    NotifyPropertyChanged("OverwriteDestination")
                End If
            End Set
        End Property
        Private _OverwriteDestination As Boolean = True

        Public Property OverwriteCheckByExtRef() As Boolean
            Get
                Return _OverwriteCheckByExtRef
            End Get
            Set(ByVal value As Boolean)
                If Not _OverwriteCheckByExtRef.Equals(value) Then
                    _OverwriteCheckByExtRef = value
                    NotifyPropertyChanged("OverwriteCheckByExtRef")
                End If
            End Set
        End Property
        Private _OverwriteCheckByExtRef As Boolean = False

        ''' <summary>
        ''' One of the two inputs to PreserveAnyDetails, hence the second notice.
        ''' </summary>
        <DefaultValue(False)>
        Public Property PreserveExistingDetails() As Boolean
            Get
                Return _PreserveExistingDetails
            End Get
            Set(ByVal value As Boolean)
                If Not _PreserveExistingDetails.Equals(value) Then
                    _PreserveExistingDetails = value
                    NotifyPropertyChanged("PreserveExistingDetails")
                    NotifyPropertyChanged("PreserveAnyDetails")
                End If
            End Set
        End Property
        Private _PreserveExistingDetails As Boolean

        ''' <summary>
        ''' Each Use* flag below is paired with a value property. The value is stored whether or not
        ''' its flag is on, so turning a flag off and back on restores the earlier value.
        ''' </summary>
        <DefaultValueAttribute(False)>
        Public Property UseOverrideItemTitle() As Boolean
            Get
                Return _UseOverrideItemTitle
            End Get
            Set(ByVal value As Boolean)
                If Not _UseOverrideItemTitle.Equals(value) Then
                    _UseOverrideItemTitle = value
                    NotifyPropertyChanged("UseOverrideItemTitle")
                End If
            End Set
        End Property
        Private _UseOverrideItemTitle As Boolean

        Public Property OverrideItemTitle() As String
            Get
                Return _OverrideItemTitle
            End Get
            Set(ByVal value As String)
                If (_OverrideItemTitle Is Nothing) OrElse Not _OverrideItemTitle.Equals(value) Then
                    _OverrideItemTitle = value
                    NotifyPropertyChanged("OverrideItemTitle")
                End If
            End Set
        End Property
        Private _OverrideItemTitle As String

        <DefaultValueAttribute(False)>
        Public Property UseOverrideFirstArtistName() As Boolean
            Get
                Return _UseOverrideFirstArtistName
            End Get
            Set(ByVal value As Boolean)
                If Not _UseOverrideFirstArtistName.Equals(value) Then
                    _UseOverrideFirstArtistName = value
                    NotifyPropertyChanged("UseOverrideFirstArtistName")
                End If
            End Set
        End Property
        Private _UseOverrideFirstArtistName As Boolean

        Public Property OverrideFirstArtistName() As String
            Get
                Return _OverrideFirstArtistName
            End Get
            Set(ByVal value As String)
                If (_OverrideFirstArtistName Is Nothing) OrElse Not _OverrideFirstArtistName.Equals(value) Then
                    _OverrideFirstArtistName = value
                    NotifyPropertyChanged("OverrideFirstArtistName")
                End If
            End Set
        End Property
        Private _OverrideFirstArtistName As String

        Public Property UseOverrideItemDescription() As Boolean
            Get
                Return _UseOverrideItemDescription
            End Get
            Set(ByVal value As Boolean)
                If Not _UseOverrideItemDescription.Equals(value) Then
                    _UseOverrideItemDescription = value
                    NotifyPropertyChanged("UseOverrideItemDescription")
                End If
            End Set
        End Property
        Private _UseOverrideItemDescription As Boolean

        Public Property OverrideItemDescription() As String
            Get
                Return _OverrideItemDescription
            End Get
            Set(ByVal value As String)
                If (_OverrideItemDescription Is Nothing) OrElse Not _OverrideItemDescription.Equals(value) Then
                    _OverrideItemDescription = value
                    NotifyPropertyChanged("OverrideItemDescription")
                End If
            End Set
        End Property
        Private _OverrideItemDescription As String

        Public Property UseOverrideExternalReference() As Boolean
            Get
                Return _UseOverrideExternalReference
            End Get
            Set(ByVal value As Boolean)
                If Not _UseOverrideExternalReference.Equals(value) Then
                    _UseOverrideExternalReference = value
                    NotifyPropertyChanged("UseOverrideExternalReference")
                End If
            End Set
        End Property
        Private _UseOverrideExternalReference As Boolean

        Public Property OverrideExternalReference() As String
            Get
                Return _OverrideExternalReference
            End Get
            Set(ByVal value As String)
                If (_OverrideExternalReference Is Nothing) OrElse Not _OverrideExternalReference.Equals(value) Then
                    _OverrideExternalReference = value
                    NotifyPropertyChanged("OverrideExternalReference")
                End If
            End Set
        End Property
        Private _OverrideExternalReference As String

        Public Property UseOverrideIsSweeper() As Boolean
            Get
                Return _UseOverrideIsSweeper
            End Get
            Set(ByVal value As Boolean)
                If Not _UseOverrideIsSweeper.Equals(value) Then
                    _UseOverrideIsSweeper = value
                    NotifyPropertyChanged("UseOverrideIsSweeper")
                End If
            End Set
        End Property
        Private _UseOverrideIsSweeper As Boolean

        Public Property OverrideIsSweeper() As Boolean
            Get
                Return _OverrideIsSweeper
            End Get
            Set(ByVal value As Boolean)
                If Not _OverrideIsSweeper.Equals(value) Then
                    _OverrideIsSweeper = value
                    NotifyPropertyChanged("OverrideIsSweeper")
                End If
            End Set
        End Property
        Private _OverrideIsSweeper As Boolean

        Public Property UseOverrideEnding() As Boolean
            Get
                Return _UseOverrideEnding
            End Get
            Set(ByVal value As Boolean)
                If Not _UseOverrideEnding.Equals(value) Then
                    _UseOverrideEnding = value
                    NotifyPropertyChanged("UseOverrideEnding")
                End If
            End Set
        End Property
        Private _UseOverrideEnding As Boolean

        ''' <summary>
        ''' MediaEndingEnum comes from the core library; the default is Cut.
        ''' </summary>
        Public Property OverrideEnding() As MyriadCore6.MediaEndingEnum
            Get
                Return _OverrideEnding
            End Get
            Set(ByVal value As MyriadCore6.MediaEndingEnum)
                If Not _OverrideEnding.Equals(value) Then
                    _OverrideEnding = value
                    NotifyPropertyChanged("OverrideEnding")
                End If
            End Set
        End Property
        Private _OverrideEnding As MyriadCore6.MediaEndingEnum = MyriadCore6.MediaEndingEnum.Cut

        Public Property UseOverrideCustomColors() As Boolean
            Get
                Return _UseOverrideCustomColors
            End Get
            Set(ByVal value As Boolean)
                If Not _UseOverrideCustomColors.Equals(value) Then
                    _UseOverrideCustomColors = value
                    NotifyPropertyChanged("UseOverrideCustomColors")
                End If
            End Set
        End Property
        Private _UseOverrideCustomColors As Boolean

        ''' <summary>
        ''' WPF Color structures: Equals compares the colour channels, and the defaults are white
        ''' text on a red background.
        ''' </summary>
        Public Property OverrideTextColor() As System.Windows.Media.Color
            Get
                Return _OverrideTextColor
            End Get
            Set(ByVal value As System.Windows.Media.Color)
                If Not _OverrideTextColor.Equals(value) Then
                    _OverrideTextColor = value
                    NotifyPropertyChanged("OverrideTextColor")
                End If
            End Set
        End Property
        Private _OverrideTextColor As System.Windows.Media.Color = Windows.Media.Colors.White

        Public Property OverrideBackColor() As System.Windows.Media.Color
            Get
                Return _OverrideBackColor
            End Get
            Set(ByVal value As System.Windows.Media.Color)
                If Not _OverrideBackColor.Equals(value) Then
                    _OverrideBackColor = value
                    NotifyPropertyChanged("OverrideBackColor")
                End If
            End Set
        End Property
        Private _OverrideBackColor As System.Windows.Media.Color = Windows.Media.Colors.Red

        ''' <summary>
        ''' A single flag with no paired value property.
        ''' </summary>
        Public Property UseOverrideAutoTop() As Boolean
            Get
                Return _UseOverrideAutoTop
            End Get
            Set(ByVal value As Boolean)
                If Not _UseOverrideAutoTop.Equals(value) Then
                    _UseOverrideAutoTop = value
                    NotifyPropertyChanged("UseOverrideAutoTop")
                End If
            End Set
        End Property
        Private _UseOverrideAutoTop As Boolean

        Public Property UseOverrideNormalisation() As Boolean
            Get
                Return _UseOverrideNormalisation
            End Get
            Set(ByVal value As Boolean)
                If Not _UseOverrideNormalisation.Equals(value) Then
                    _UseOverrideNormalisation = value
                    NotifyPropertyChanged("UseOverrideNormalisation")
                End If
            End Set
        End Property
        Private _UseOverrideNormalisation As Boolean

        ''' <summary>
        ''' Record whether the legacy percentage setters or the dB setters ran on this instance.
        ''' OnDeserialized reads them to decide whether a conversion is needed.
        ''' </summary>
        Private _LegacyNormaliseSet As Boolean = False
        Private _DbNormaliseSet As Boolean = False

        ''' <summary>
        ''' The normalisation mode is stored as is; the peak and RMS levels below come in percentage
        ''' and decibel forms.
        ''' </summary>
        Public Property NormaliseMode As NormaliseModeEnum
            Get
                Return _NormaliseMode
            End Get
            Set(ByVal value As NormaliseModeEnum)
                If Not _NormaliseMode.Equals(value) Then
                    _NormaliseMode = value
                    NotifyPropertyChanged("NormaliseMode")
                End If
            End Set
        End Property
        Private _NormaliseMode As NormaliseModeEnum

        ''' <summary>
        ''' Obsolete only as a warning, so serializers can still set it. The flag is raised even
        ''' when the value is unchanged, so its mere presence in saved data counts as legacy. This
        ''' setter never updates the dB value; that happens only in OnDeserialized.
        ''' </summary>
        <Obsolete("Use NormaliseLevelPeakdB instead")>
        Public Property NormaliseLevelPeak() As Double
            Get
                Return _NormaliseLevelPeak
            End Get
            Set(ByVal value As Double)
                _LegacyNormaliseSet = True
                If Not _NormaliseLevelPeak.Equals(value) Then
                    _NormaliseLevelPeak = value
                    NotifyPropertyChanged("NormaliseLevelPeak")
                End If
            End Set
        End Property
        ''' <summary>
        ''' The percentage defaults of 63 and 37 sit next to dB defaults of -4 and -8; the two forms
        ''' are not recalculated from each other until a dB setter runs.
        ''' </summary>
        Private _NormaliseLevelPeak As Double = 63

        ''' <summary>
        ''' The preferred level. It marks dB as supplied and writes the matching percentage, rounded
        ''' to a whole number, straight into the field, so the legacy flag stays clear. When the
        ''' value is unchanged, the percentage is not recomputed.
        ''' </summary>
        Public Property NormaliseLevelPeakdB() As Double
            Get
                Return _NormaliseLevelPeakdB
            End Get
            Set(ByVal value As Double)
                _DbNormaliseSet = True
                If Not _NormaliseLevelPeakdB.Equals(value) Then
                    _NormaliseLevelPeakdB = value
                    _NormaliseLevelPeak = Math.Round(MultimediaApi.ConvertDecibelsToPercentage(_NormaliseLevelPeakdB), 0)
                    NotifyPropertyChanged("NormaliseLevelPeakdB")
                    NotifyPropertyChanged("NormaliseLevelPeak")
                End If
            End Set
        End Property
        Private _NormaliseLevelPeakdB As Double = -4

        <Obsolete("Use NormaliseLevelRMSdB instead")>
        Public Property NormaliseLevelRMS() As Double
            Get
                Return _NormaliseLevelRMS
            End Get
            Set(ByVal value As Double)
                _LegacyNormaliseSet = True
                If Not _NormaliseLevelRMS.Equals(value) Then
                    _NormaliseLevelRMS = value
                    NotifyPropertyChanged("NormaliseLevelRMS")
                End If
            End Set
        End Property
        Private _NormaliseLevelRMS As Double = 37

        ''' <summary>
        ''' Same pattern as NormaliseLevelPeakdB, applied to the RMS pair.
        ''' </summary>
        Public Property NormaliseLevelRMSdB() As Double
            Get
                Return _NormaliseLevelRMSdB
            End Get
            Set(ByVal value As Double)
                _DbNormaliseSet = True
                If Not _NormaliseLevelRMSdB.Equals(value) Then
                    _NormaliseLevelRMSdB = value
                    _NormaliseLevelRMS = Math.Round(MultimediaApi.ConvertDecibelsToPercentage(_NormaliseLevelRMSdB), 0)
                    NotifyPropertyChanged("NormaliseLevelRMS")
                    NotifyPropertyChanged("NormaliseLevelRMSdB")
                End If
            End Set
        End Property
        Private _NormaliseLevelRMSdB As Double = -8

        ''' <summary>
        ''' Stored only; nothing in this class reads it.
        ''' </summary>
        Public Property GenerateRemotePreviews() As Boolean
            Get
                Return _GenerateRemotePreviews
            End Get
            Set(ByVal value As Boolean)
                If Not _GenerateRemotePreviews.Equals(value) Then
                    _GenerateRemotePreviews = value
                    NotifyPropertyChanged("GenerateRemotePreviews")
                End If
            End Set
        End Property
        Private _GenerateRemotePreviews As Boolean

        Public Property UseOverrideIntroStart() As Boolean
            Get
                Return _UseOverrideIntroStart
            End Get
            Set(ByVal value As Boolean)
                If Not _UseOverrideIntroStart.Equals(value) Then
                    _UseOverrideIntroStart = value
                    NotifyPropertyChanged("UseOverrideIntroStart")
                End If
            End Set
        End Property
        Private _UseOverrideIntroStart As Boolean

        ''' <summary>
        ''' A zero TimeSpan by default; it only matters while UseOverrideIntroStart is set.
        ''' </summary>
        Public Property OverrideIntroStart() As TimeSpan
            Get
                Return _OverrideIntroStart
            End Get
            Set(ByVal value As TimeSpan)
                If Not _OverrideIntroStart.Equals(value) Then
                    _OverrideIntroStart = value
                    NotifyPropertyChanged("OverrideIntroStart")
                End If
            End Set
        End Property
        Private _OverrideIntroStart As TimeSpan

        Public Property UseOverrideIntroEnd() As Boolean
            Get
                Return _UseOverrideIntroEnd
            End Get
            Set(ByVal value As Boolean)
                If Not _UseOverrideIntroEnd.Equals(value) Then
                    _UseOverrideIntroEnd = value
                    NotifyPropertyChanged("UseOverrideIntroEnd")
                End If
            End Set
        End Property
        Private _UseOverrideIntroEnd As Boolean

        Public Property OverrideIntroEnd() As TimeSpan
            Get
                Return _OverrideIntroEnd
            End Get
            Set(ByVal value As TimeSpan)
                If Not _OverrideIntroEnd.Equals(value) Then
                    _OverrideIntroEnd = value
                    NotifyPropertyChanged("OverrideIntroEnd")
                End If
            End Set
        End Property
        Private _OverrideIntroEnd As TimeSpan

        ''' <summary>
        ''' Selects which of the two extro values below carries the override; both are stored
        ''' independently.
        ''' </summary>
        <DefaultValueAttribute(OverrideExtroTypeEnum.None)>
        Public Property OverrideExtroType() As OverrideExtroTypeEnum
            Get
                Return _OverrideExtroType
            End Get
            Set(ByVal value As OverrideExtroTypeEnum)
                If Not _OverrideExtroType.Equals(value) Then
                    _OverrideExtroType = value
                    NotifyPropertyChanged("OverrideExtroType")
                End If
            End Set
        End Property
        Private _OverrideExtroType As OverrideExtroTypeEnum = OverrideExtroTypeEnum.None

        Public Property OverrideExtroAbsolute() As TimeSpan
            Get
                Return _OverrideExtroAbsolute
            End Get
            Set(ByVal value As TimeSpan)
                If Not _OverrideExtroAbsolute.Equals(value) Then
                    _OverrideExtroAbsolute = value
                    NotifyPropertyChanged("OverrideExtroAbsolute")
                End If
            End Set
        End Property
        Private _OverrideExtroAbsolute As TimeSpan

        Public Property OverrideExtroRelative() As TimeSpan
            Get
                Return _OverrideExtroRelative
            End Get
            Set(ByVal value As TimeSpan)
                If Not _OverrideExtroRelative.Equals(value) Then
                    _OverrideExtroRelative = value
                    NotifyPropertyChanged("OverrideExtroRelative")
                End If
            End Set
        End Property
        Private _OverrideExtroRelative As TimeSpan

        Public Property UseOverrideEndDate() As Boolean
            Get
                Return _UseOverrideEndDate
            End Get
            Set(ByVal value As Boolean)
                If Not _UseOverrideEndDate.Equals(value) Then
                    _UseOverrideEndDate = value
                    NotifyPropertyChanged("UseOverrideEndDate")
                End If
            End Set
        End Property
        Private _UseOverrideEndDate As Boolean

        ''' <summary>
        ''' A day count, defaulting to 0, paired with OverrideEndDateTime, the time of day set
        ''' below.
        ''' </summary>
        Public Property OverrideEndDateDays() As Integer
            Get
                Return _OverrideEndDateDays
            End Get
            Set(ByVal value As Integer)
                If Not _OverrideEndDateDays.Equals(value) Then
                    _OverrideEndDateDays = value
                    NotifyPropertyChanged("OverrideEndDateDays")
                End If
            End Set
        End Property
        Private _OverrideEndDateDays As Integer = 0

        Public Property OverrideEndDateTime() As TimeSpan
            Get
                Return _OverrideEndDateTime
            End Get
            Set(ByVal value As TimeSpan)
                If Not _OverrideEndDateTime.Equals(value) Then
                    _OverrideEndDateTime = value
                    NotifyPropertyChanged("OverrideEndDateTime")
                End If
            End Set
        End Property
        Private _OverrideEndDateTime As TimeSpan = TimeSpan.FromHours(4) '04:00

        Public Property UseOverrideDeleteDate() As Boolean
            Get
                Return _UseOverrideDeleteDate
            End Get
            Set(ByVal value As Boolean)
                If Not _UseOverrideDeleteDate.Equals(value) Then
                    _UseOverrideDeleteDate = value
                    NotifyPropertyChanged("UseOverrideDeleteDate")
                End If
            End Set
        End Property
        Private _UseOverrideDeleteDate As Boolean

        ''' <summary>
        ''' A delete day count, defaulting to 1, paired with a time of day that defaults to zero.
        ''' </summary>
        Public Property OverrideDeleteDateDays() As Integer
            Get
                Return _OverrideDeleteDateDays
            End Get
            Set(ByVal value As Integer)
                If Not _OverrideDeleteDateDays.Equals(value) Then
                    _OverrideDeleteDateDays = value
                    NotifyPropertyChanged("OverrideDeleteDateDays")
                End If
            End Set
        End Property
        Private _OverrideDeleteDateDays As Integer = 1

        ''' <summary>
        ''' EmitDefaultValue is True, so data-contract serialization writes this even when it is
        ''' zero.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=True)> Public Property OverrideDeleteDateTime() As TimeSpan
            Get
                Return _OverrideDeleteDateTime
            End Get
            Set(ByVal value As TimeSpan)
                If Not _OverrideDeleteDateTime.Equals(value) Then
                    _OverrideDeleteDateTime = value
                    NotifyPropertyChanged("OverrideDeleteDateTime")
                End If
            End Set
        End Property
        Private _OverrideDeleteDateTime As TimeSpan

        ''' <summary>
        ''' The second input to PreserveAnyDetails.
        ''' </summary>
        <DefaultValue(False)>
        Public Property PreserveExistingSchedulingDetails() As Boolean
            Get
                Return _PreserveExistingSchedulingDetails
            End Get
            Set(ByVal value As Boolean)
                If Not _PreserveExistingSchedulingDetails.Equals(value) Then
                    _PreserveExistingSchedulingDetails = value
                    NotifyPropertyChanged("PreserveExistingSchedulingDetails")
                    NotifyPropertyChanged("PreserveAnyDetails")
                End If
            End Set
        End Property
        Private _PreserveExistingSchedulingDetails As Boolean

        Public Property UseOverrideCategoryNumber() As Boolean
            Get
                Return _UseOverrideCategoryNumber
            End Get
            Set(ByVal value As Boolean)
                If Not _UseOverrideCategoryNumber.Equals(value) Then
                    _UseOverrideCategoryNumber = value
                    NotifyPropertyChanged("UseOverrideCategoryNumber")
                End If
            End Set
        End Property
        Private _UseOverrideCategoryNumber As Boolean

        Public Property OverrideCategoryNumber() As Integer
            Get
                Return _OverrideCategoryNumber
            End Get
            Set(ByVal value As Integer)
                If Not _OverrideCategoryNumber.Equals(value) Then
                    _OverrideCategoryNumber = value
                    NotifyPropertyChanged("OverrideCategoryNumber")
                End If
            End Set
        End Property
        Private _OverrideCategoryNumber As Integer

        ''' <summary>
        ''' Defaults to InhibitScheduling; the other members either keep the existing state or allow
        ''' scheduling.
        ''' </summary>
        Public Property AllowSchedule As AllowScheduleOptionsEnum
            Get
                Return _AllowSchedule
            End Get
            Set(ByVal value As AllowScheduleOptionsEnum)
                If Not _AllowSchedule.Equals(value) Then
                    _AllowSchedule = value
                    NotifyPropertyChanged("AllowSchedule")
                End If
            End Set
        End Property
        Private _AllowSchedule As AllowScheduleOptionsEnum = AllowScheduleOptionsEnum.InhibitScheduling

        Public Property UseOverrideItemAttributes() As Boolean
            Get
                Return _UseOverrideItemAttributes
            End Get
            Set(ByVal value As Boolean)
                If Not _UseOverrideItemAttributes.Equals(value) Then
                    _UseOverrideItemAttributes = value
                    NotifyPropertyChanged("UseOverrideItemAttributes")
                End If
            End Set
        End Property
        Private _UseOverrideItemAttributes As Boolean

        ''' <summary>
        ''' Stored next to the attribute override list; nothing in this class combines the two.
        ''' </summary>
        Public Property IgnoreSourceItemAttributes() As Boolean
            Get
                Return _IgnoreSourceItemAttributes
            End Get
            Set(ByVal value As Boolean)
                If Not _IgnoreSourceItemAttributes.Equals(value) Then
                    _IgnoreSourceItemAttributes = value
                    NotifyPropertyChanged("IgnoreSourceItemAttributes")
                End If
            End Set
        End Property
        Private _IgnoreSourceItemAttributes As Boolean

        ''' <summary>
        ''' The getter creates an empty list when the field is Nothing, so callers always receive a
        ''' list. Editing that list in place raises no notification; only assigning a list does.
        ''' </summary>
        Public Property OverrideItemAttributes() As List(Of MyriadMediaEngineCore6.ItemAttribute)
            Get
                If _OverrideItemAttributes Is Nothing Then
                    _OverrideItemAttributes = New List(Of MyriadMediaEngineCore6.ItemAttribute)
                End If
                Return _OverrideItemAttributes
            End Get
            Set(ByVal value As List(Of MyriadMediaEngineCore6.ItemAttribute))
                ' List equality is by reference, so assigning a different list with the same
                ' contents still replaces the field and raises a notice.
                If (_OverrideItemAttributes Is Nothing) OrElse Not _OverrideItemAttributes.Equals(value) Then
                    _OverrideItemAttributes = value
                    NotifyPropertyChanged("OverrideItemAttributes")
                End If
            End Set
        End Property
        Private _OverrideItemAttributes As List(Of MyriadMediaEngineCore6.ItemAttribute) = New List(Of MyriadMediaEngineCore6.ItemAttribute)

        ''' <summary>
        ''' Newtonsoft's ShouldSerialize naming convention omits an empty or Nothing list from JSON.
        ''' On load, a missing list leaves the field initializer's empty list in place.
        ''' </summary>
        Function ShouldSerializeOverrideItemAttributes() As Boolean
            Return (_OverrideItemAttributes IsNot Nothing AndAlso _OverrideItemAttributes.Count > 0)
        End Function

        ''' <summary>
        ''' Stored only; nothing in this class reads it.
        ''' </summary>
        Public Property RemoveAdvertRequestedPlays() As Boolean
            Get
                Return _RemoveAdvertRequestedPlays
            End Get
            Set(ByVal value As Boolean)
                If Not _RemoveAdvertRequestedPlays.Equals(value) Then
                    _RemoveAdvertRequestedPlays = value
                    NotifyPropertyChanged("RemoveAdvertRequestedPlays")
                End If
            End Set
        End Property
        Private _RemoveAdvertRequestedPlays As Boolean

        Public Property PreventTimeStretching() As Boolean
            Get
                Return _PreventTimeStretching
            End Get
            Set(ByVal value As Boolean)
                If Not _PreventTimeStretching.Equals(value) Then
                    _PreventTimeStretching = value
                    NotifyPropertyChanged("PreventTimeStretching")
                End If
            End Set
        End Property
        Private _PreventTimeStretching As Boolean


        ''' <summary>
        ''' Shared, so it needs no settings instance. Each call builds a new list of display labels
        ''' paired with angle-bracket tokens: date and time in local, UTC and XML forms, the
        ''' computer name, file name parts, and the media ID. Entries built with no arguments sit
        ''' between those groups.
        ''' </summary>
        Public Shared Function GetImporterGroupStringReplacements() As List(Of HeaderWithReference)
            Dim output As New List(Of HeaderWithReference)
            With output
                .Add(New HeaderWithReference("Current Date", "<CURRENTDATE>"))
                .Add(New HeaderWithReference("Current Time", "<CURRENTTIME>"))
                .Add(New HeaderWithReference("Current Date+Time", "<CURRENTDATETIME>"))
                .Add(New HeaderWithReference("Current Date+Time (XML)", "<CURRENTDATETIMEXML>"))
                .Add(New HeaderWithReference("Current Date+Time (UTC)", "<CURRENTUTCDATETIME>"))
                .Add(New HeaderWithReference("Current Date+Time (UTC) (XML)", "<CURRENTUTCDATETIMEXML>"))
                .Add(New HeaderWithReference())
                .Add(New HeaderWithReference("Computer name", "<COMPUTERNAME>"))
                .Add(New HeaderWithReference())
                .Add(New HeaderWithReference("Filename", "<FILENAME>"))
                .Add(New HeaderWithReference("Filename (full)", "<FILEFULLNAME>"))
                .Add(New HeaderWithReference("File title", "<FILETITLE>"))
                .Add(New HeaderWithReference("File extension", "<FILEEXTENSION>"))
                .Add(New HeaderWithReference("File path", "<FILEPATH>"))
                .Add(New HeaderWithReference())
                .Add(New HeaderWithReference("Media ID", "<MEDIAID>"))
            End With

            Return output
        End Function

    End Class

End Namespace
