' Manages one user's preferences: it works out where the settings file lives, loads it and saves
' it as XML through a DataContractSerializer, and sends usage metrics for each preference section.
' Loading creates the user's folder on first use and can fill it from a shared "_Template" folder.
' An older Preferences.xml is converted to the current file if that file is missing. Every object
' this class hands out has had SetPaths called, which gives SavePreferences its target file and
' passes the user folder down to each sub-object. Saving writes a temporary file first and only
' then replaces the existing one.
Imports System.Runtime.Serialization
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Common6
Imports System.IO
Imports System.Xml.Serialization


Public Class Preferences


    ''' <summary>
    ''' The user's own folder, not the shared base folder; SetPaths fills it.
    ''' </summary>
    Private _BaseDirectory As String = ""
    ''' <summary>
    ''' Full path of the current-format file; it stays empty until SetPaths runs, and
    ''' SavePreferences refuses to save while it is blank.
    ''' </summary>
    Private _SettingsFilename As String = ""
    Public ReadOnly Property BaseDirectory() As String
        Get
            Return _BaseDirectory
        End Get
    End Property

    ''' <summary>
    ''' Sets this preferences object to use the supplied settings file and sub-objects to use respective folders in the same root
    ''' </summary>
    ''' <param name="usersBaseDirectory">Directory where the Settings file and sub-folders are (or will be)</param>
    Public Sub SetPaths(usersBaseDirectory As String)
        ' The same folder is given to all fourteen sub-objects below, so their BaseDirectory
        ' always matches this object's after the call. A sub-object assigned later through its
        ' property setter is not updated until SetPaths is called again.
        _BaseDirectory = usersBaseDirectory
        _SettingsFilename = IO.Path.Combine(_BaseDirectory, SETTINGS_FILENAME_V6)
        _General.BaseDirectory = usersBaseDirectory
        _MediaItems.BaseDirectory = usersBaseDirectory
        _MediaLibrary.BaseDirectory = usersBaseDirectory
        _Favourites.BaseDirectory = usersBaseDirectory
        _ScheduleEdit.BaseDirectory = usersBaseDirectory
        _LogItems.BaseDirectory = usersBaseDirectory
        _SmoothEdit.BaseDirectory = usersBaseDirectory
        _SocialMedia.BaseDirectory = usersBaseDirectory

        _Layout.BaseDirectory = usersBaseDirectory
        _Pad.BaseDirectory = usersBaseDirectory
        _Players.BaseDirectory = usersBaseDirectory
        _Recorders.BaseDirectory = usersBaseDirectory
        _QuickRecorder.BaseDirectory = usersBaseDirectory
        _SegEdit.BaseDirectory = usersBaseDirectory

    End Sub


    ''' <summary>
    ''' Name of the older-format file; it is only read, as a source for conversion or for the
    ''' existence check.
    ''' </summary>
    Private Const SETTINGS_FILENAME_V5 As String = "Preferences.xml"
    Private Const SETTINGS_FILENAME_V6 As String = "Preferences6.xml"

    Public Shared Function GetUserPreferencesFilename(userName As String, settingsBaseFolder As String, versionNumber As Integer) As String

        If String.IsNullOrWhiteSpace(userName) Then Return Nothing

        Dim userSettingsFolder As String = IO.Path.Combine(settingsBaseFolder, userName)

        ' Based on Version Return the ENTIRE Preferences File
        Select Case versionNumber
            Case 6
                ' Return Was a 6 filename
                Return IO.Path.Combine(userSettingsFolder, SETTINGS_FILENAME_V6)

            Case Else
                ' V5 REALLY SHOUlD'nt be used, BUT FOR LEGACY PORTAbILITY....
                Return IO.Path.Combine(userSettingsFolder, SETTINGS_FILENAME_V5)

        End Select

    End Function

    ''' <summary>
    ''' True when either the current file or the older file exists for the user, so a user who still
    ''' has only the older file counts as existing.
    ''' </summary>
    Public Shared Function UserPreferencesExists(userName As String, settingsBaseFolder As String) As Boolean

        Dim debugInfo As String = $"Username='{userName}'"
        EnterMethod2(DebugMode.Verbose, debugInfo)

        If String.IsNullOrWhiteSpace(userName) Then
            ExitMethod2(DebugMode.Verbose, "No username specified")
            Return False
        End If

        Dim result As Boolean
        ' Check for Preference File
        ' Check if MOST CURRENT Preferences Exists - Then Go On to older versions...
        result = CheckFileExists(GetUserPreferencesFilename(userName, settingsBaseFolder, 6))

        ' The older file is only looked for when the current one is missing.
        If Not result = True Then

            result = CheckFileExists(GetUserPreferencesFilename(userName, settingsBaseFolder, 5))


        End If

        ExitMethod2(DebugMode.Verbose, "Result:" & result.ToString)
        Return result


    End Function

    ''' <summary>
    ''' Retrieves the preferences object for the specified user from the supplied XML file.  Returns NOTHING if any error occurs
    ''' </summary>
    ''' <param name="userName">Username as selected by tge user and use to name the user's parameters file</param>
    ''' <param name="settingsBaseFolder">Base directory where preference files for all users are stored</param>
    ''' <param name="silentMode">True if any errors should be written to the debug log and returned to the caller, false if errors should be shown to the user</param>
    Public Shared Function LoadUserPreferences(userName As String, settingsBaseFolder As String, silentMode As Boolean) As Preferences

        ' A blank user name returns Nothing before any folder is touched. Callers must treat
        ' Nothing as a failure, whereas a missing file gives a fresh object.
        Dim info As String = $"Username='{userName}',SilentMode={silentMode.ToString}"
        EnterMethod(info)

        If String.IsNullOrWhiteSpace(userName) Then
            info = "No username specified"
            ExitMethod(info)
            Return Nothing
        End If


        ' User Settings FileName.
        Dim userSettingsFileName = GetUserPreferencesFilename(userName, settingsBaseFolder, 6)
        Dim userSettingsDirectory As String = Path.GetDirectoryName(userSettingsFileName)

        Try
            If Not IO.Directory.Exists(userSettingsDirectory) Then
                ' The template is copied only when the folder has just been created, so an
                ' existing user never gets template files merged in.
                IO.Directory.CreateDirectory(userSettingsDirectory)

                ' See if there's a Template to COPY from.
                Dim templatePath = IO.Path.Combine(settingsBaseFolder, "_Template")

                ' The second argument to CheckDirectoryIsValid is True; the copy runs only on the
                ' Success result.
                If CheckDirectoryIsValid(templatePath, True) = CheckDirectoryResultsEnum.Success Then
                    Try
                        If silentMode Then
                            ' In silent mode no UI is shown and copy errors surface as exceptions.
                            ' Otherwise the framework shows its own dialogs for errors only.
                            My.Computer.FileSystem.CopyDirectory(templatePath, userSettingsDirectory)
                        Else
                            My.Computer.FileSystem.CopyDirectory(templatePath, userSettingsDirectory, Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs)
                        End If
                    Catch ex As Exception
                        ' A failed template copy is reported but not fatal: loading goes on, and a
                        ' new or converted file may still be used.
                        ReportError(String.Format(My.Resources.DatabaseResources.CopyingTemplateUserAccountFrom0To1Text, templatePath, userSettingsDirectory), ex, silentMode, False)

                    End Try

                End If

            End If
        Catch ex As Exception
            ' If the user folder cannot be created, nothing can be saved later, so the method
            ' gives up and returns Nothing.
            ReportError(String.Format(My.Resources.DatabaseResources.CreatingUserPreferencesFolder0Text, userSettingsDirectory), ex, silentMode, False)
            ExitMethod()
            Return Nothing
        End Try

        ' We may be upgrading and there's an existing 5 file... if so let's convert it!
        If Not CheckFileExists(userSettingsFileName) Then
            ' Conversion is tried only when no current file exists. After a successful conversion
            ' the check below finds the new file and reads it.
            Dim legacyUserToImportFrom = GetUserPreferencesFilename(userName, settingsBaseFolder, 5)
            If CheckFileExists(legacyUserToImportFrom) Then
                DbCoreMethods.ConvertV5FileToV6(legacyUserToImportFrom, userSettingsFileName)
            End If
        End If


        ' Check to see if the preferences file exists. This will happen if the user is new
        ' and hasn't ever logged in before.
        If Not CheckFileExists(userSettingsFileName) Then
            ' If file doesn't exist, return a new preference object.
            Dim result As Preferences = New Preferences
            ' A brand new user gets defaults, but SetPaths still runs so a later SavePreferences
            ' knows where to write.
            result.SetPaths(userSettingsDirectory)
            info = "no existing preferences file,so returning new empty preferences"
            ExitMethod(info)
            Return result
        End If

        Try
            Dim serializer As DataContractSerializer = New DataContractSerializer(GetType(Preferences))
            Using sr As StreamReader = New StreamReader(userSettingsFileName)
                ' The reader's underlying stream is passed to the serializer, which reads the XML
                ' bytes directly.
                Dim result As Preferences = serializer.ReadObject(sr.BaseStream)
                ' Paths are set after reading, so they always follow the folder the file was
                ' loaded from, whatever the file contains.
                result.SetPaths(userSettingsDirectory)
                info = "Success"
                ExitMethod(info)
                Return result
            End Using

        Catch ex As SerializationException
            ' Preferences saved by an earlier build used a different namespace; handle them gracefully
            ' by starting with new empty preferences.
            If ex.Message.Contains("'Preferences', namespace ''") Then
                ' A root element named Preferences with an empty namespace does not match the
                ' namespace this serializer expects. Such a file is treated as unreadable old
                ' data: the error is always logged silently and defaults are returned, so the user
                ' is not blocked.
                ReportError("reading the legacy preferences from WestWind", ex, True, False)
                Dim result2 As Preferences = New Preferences
                result2.SetPaths(userSettingsDirectory)
                info = "returning new empty preferences"
                ExitMethod(info)
                Return result2
            End If

            ' Any other serialization failure, such as malformed XML, returns Nothing and is
            ' reported according to silentMode.
            ReportError(String.Format(My.Resources.DatabaseResources.ReadingPreferencesFromText, userSettingsFileName), ex, silentMode, False)
            info = "Failed to read"
            ExitMethod(info)
            Return Nothing

        Catch ex As Exception
            ReportError(String.Format(My.Resources.DatabaseResources.ReadingPreferencesFromText, userSettingsFileName), ex, silentMode, False)
            info = "Failed to read"
            ExitMethod(info)
            Return Nothing
        End Try


    End Function


    ''' <summary>
    ''' Returns False without doing anything when SetPaths was never called. Otherwise it returns
    ''' True only if all three steps succeed: write the temp file, delete the old file, then rename.
    ''' </summary>
    Public Function SavePreferences(silentMode As Boolean) As Boolean

        If String.IsNullOrWhiteSpace(_SettingsFilename) Then Return False

        ' Only the extension changes, so "Preferences6.xml" gives "Preferences6.tmp" in the same
        ' folder. A .tmp left by an earlier failed save is overwritten, because the writer does
        ' not append.
        Dim tempFilename As String = System.IO.Path.ChangeExtension(_SettingsFilename, "tmp")
        Dim info As String = $"tempFilename: {tempFilename}"
        Append(info, DebugMode.Verbose, DebugIndent.None)

        ' ********************************************* Save V6 Files 
        ' By saving the file with a .tmp extension first then deleting the old file
        ' the user will still have the preferences from the previous successful 
        ' save even if the save or deletion of the old file partially fails

        Try
            Dim serializer As DataContractSerializer = New DataContractSerializer(GetType(Preferences))
            Using sw As StreamWriter = New StreamWriter(tempFilename, False)
                serializer.WriteObject(sw.BaseStream, Me)
                sw.Close()
            End Using
        Catch ex As Exception
            ' If writing the temp file fails, the existing settings file has not been touched yet.
            ReportError(String.Format(My.Resources.DatabaseResources.SavingYourMyriadPreferencesToFile0Text, _SettingsFilename), ex, silentMode, False)
            Return False
        End Try

        ' The old file must be removed first, because File.Move throws when the destination
        ' already exists.
        If CheckFileExists(_SettingsFilename) Then
            Try
                ' Now delete the existing one
                GeneralEx.DFSDelete(_SettingsFilename)
            Catch ex As Exception
                ReportError(String.Format(My.Resources.DatabaseResources.RemovingOldPreferencesFile0Text, _SettingsFilename), ex, silentMode, False)
                ExitMethod2(DebugMode.Verbose, "failed")
                Return False
            End Try
        End If

        Try
            ' and finally rename the temp file to be the settings file
            File.Move(tempFilename, _SettingsFilename)
        Catch ex As Exception
            ' If the rename fails here, the old file has already been deleted and the new settings
            ' exist only in the .tmp file.
            ReportError(String.Format(My.Resources.DatabaseResources.RenamingTemporaryFile0To1Text, tempFilename, _SettingsFilename), ex, silentMode, False)
            ExitMethod2(DebugMode.Verbose, "failed")
            Return False
        End Try

        Return True

    End Function

    ''' <summary>
    ''' Created on the first call to SendPreferenceMetrics and reused on later calls, always
    ''' watching this Preferences instance.
    ''' </summary>
    Private _MetricsWatcher As ObjectWatcher = Nothing
    Public Sub SendPreferenceMetrics()
        If _MetricsWatcher Is Nothing Then _MetricsWatcher = New ObjectWatcher(Me)
        ' Each block follows the same pattern. Fresh string and number dictionaries are filled by
        ' the section's GetPreferenceMetrics, then sent as one event named after the section.
        ' Thirteen sections are sent this way; QuickRecorder is not among them.
        With _General
            Const Evnt As String = "General.Preferences"
            Dim pstr As New Dictionary(Of String, String)
            Dim pnumb As New Dictionary(Of String, Double)
            .GetPreferenceMetrics(pstr, pnumb)
            _MetricsWatcher.TrackEvent(Evnt, pstr, pnumb)
        End With


        With _MediaItems
            Const Evnt As String = "MediaItems.Preferences"
            Dim pstr As New Dictionary(Of String, String)
            Dim pnumb As New Dictionary(Of String, Double)
            .GetPreferenceMetrics(pstr, pnumb)
            _MetricsWatcher.TrackEvent(Evnt, pstr, pnumb)
        End With


        With _MediaLibrary
            Const Evnt As String = "MediaLibrary.Preferences"
            Dim pstr As New Dictionary(Of String, String)
            Dim pnumb As New Dictionary(Of String, Double)
            .GetPreferenceMetrics(pstr, pnumb)
            _MetricsWatcher.TrackEvent(Evnt, pstr, pnumb)
        End With


        With _Favourites
            Const Evnt As String = "Favourites.Preferences"
            Dim pstr As New Dictionary(Of String, String)
            Dim pnumb As New Dictionary(Of String, Double)
            .GetPreferenceMetrics(pstr, pnumb)
            _MetricsWatcher.TrackEvent(Evnt, pstr, pnumb)
        End With


        With _Pad
            Const Evnt As String = "Pad.Preferences"
            Dim pstr As New Dictionary(Of String, String)
            Dim pnumb As New Dictionary(Of String, Double)
            .GetPreferenceMetrics(pstr, pnumb)
            _MetricsWatcher.TrackEvent(Evnt, pstr, pnumb)
        End With


        With _Layout
            Const Evnt As String = "Layout.Preferences"
            Dim pstr As New Dictionary(Of String, String)
            Dim pnumb As New Dictionary(Of String, Double)
            .GetPreferenceMetrics(pstr, pnumb)
            _MetricsWatcher.TrackEvent(Evnt, pstr, pnumb)
        End With


        With _LogItems
            Const Evnt As String = "LogItems.Preferences"
            Dim pstr As New Dictionary(Of String, String)
            Dim pnumb As New Dictionary(Of String, Double)
            .GetPreferenceMetrics(pstr, pnumb)
            _MetricsWatcher.TrackEvent(Evnt, pstr, pnumb)
        End With


        With _ScheduleEdit
            ' This event name is "ScheduleEditor", which differs from the property name
            ' ScheduleEdit.
            Const Evnt As String = "ScheduleEditor.Preferences"
            Dim pstr As New Dictionary(Of String, String)
            Dim pnumb As New Dictionary(Of String, Double)
            .GetPreferenceMetrics(pstr, pnumb)
            _MetricsWatcher.TrackEvent(Evnt, pstr, pnumb)
        End With


        With _SegEdit
            Const Evnt As String = "SegEdit.Preferences"
            Dim pstr As New Dictionary(Of String, String)
            Dim pnumb As New Dictionary(Of String, Double)
            .GetPreferenceMetrics(pstr, pnumb)
            _MetricsWatcher.TrackEvent(Evnt, pstr, pnumb)
        End With


        With _Players
            Const Evnt As String = "Players.Preferences"
            Dim pstr As New Dictionary(Of String, String)
            Dim pnumb As New Dictionary(Of String, Double)
            .GetPreferenceMetrics(pstr, pnumb)
            _MetricsWatcher.TrackEvent(Evnt, pstr, pnumb)
        End With


        With _Recorders
            Const Evnt As String = "Recorders.Preferences"
            Dim pstr As New Dictionary(Of String, String)
            Dim pnumb As New Dictionary(Of String, Double)
            .GetPreferenceMetrics(pstr, pnumb)
            _MetricsWatcher.TrackEvent(Evnt, pstr, pnumb)
        End With

        With _SmoothEdit
            Const Evnt As String = "SmoothEdit.Preferences"
            Dim pstr As New Dictionary(Of String, String)
            Dim pnumb As New Dictionary(Of String, Double)
            .GetPreferenceMetrics(pstr, pnumb)
            _MetricsWatcher.TrackEvent(Evnt, pstr, pnumb)
        End With


        With _SocialMedia
            Const Evnt As String = "SocialMedia.Preferences"
            Dim pstr As New Dictionary(Of String, String)
            Dim pnumb As New Dictionary(Of String, Double)
            .GetPreferenceMetrics(pstr, pnumb)
            _MetricsWatcher.TrackEvent(Evnt, pstr, pnumb)
        End With


    End Sub

    ''' <summary>
    ''' Each section property below is a plain get/set over a field created with a new default
    ''' instance. Assigning a replacement does not copy BaseDirectory into it.
    ''' </summary>
    Private _Layout As New LayoutPreferences
    Public Property Layout() As LayoutPreferences
        Get
            Return _Layout
        End Get
        Set(ByVal value As LayoutPreferences)
            _Layout = value
        End Set
    End Property


    Private _Players As New PlayerPreferences
    Public Property Players() As PlayerPreferences
        Get
            Return _Players
        End Get
        Set(ByVal value As PlayerPreferences)
            _Players = value
        End Set
    End Property


    Private _Recorders As New RecorderPreferences
    Public Property Recorders() As RecorderPreferences
        Get
            Return _Recorders
        End Get
        Set(ByVal value As RecorderPreferences)
            _Recorders = value
        End Set
    End Property


    Private _SegEdit As New SegEditPreferences
    Public Property SegEdit() As SegEditPreferences
        Get
            Return _SegEdit
        End Get
        Set(ByVal value As SegEditPreferences)
            _SegEdit = value
        End Set
    End Property


    Private _General As New GeneralPreferences
    Public Property General() As GeneralPreferences
        Get
            Return _General
        End Get
        Set(ByVal value As GeneralPreferences)

            ' The assignment is skipped only when the incoming value Equals the current one. When
            ' the current field is Nothing, the OrElse short-circuits so Equals is never called on
            ' Nothing.
            If _General Is Nothing OrElse Not _General.Equals(value) Then
                _General = value
            End If

        End Set
    End Property


    Private _MediaItems As New MediaItemPreferences
    Public Property MediaItems() As MediaItemPreferences
        Get
            Return _MediaItems
        End Get
        Set(ByVal value As MediaItemPreferences)
            _MediaItems = value
        End Set
    End Property


    Private _MediaLibrary As New MediaLibraryPreferences
    Public Property MediaLibrary() As MediaLibraryPreferences
        Get
            Return _MediaLibrary
        End Get
        Set(ByVal value As MediaLibraryPreferences)
            _MediaLibrary = value
        End Set
    End Property


    Private _Pad As New PadPreferences
    Public Property Pad() As PadPreferences
        Get
            Return _Pad
        End Get
        Set(ByVal value As PadPreferences)
            _Pad = value
        End Set
    End Property


    Private _SmoothEdit As New SmoothEditPreferences
    Public Property SmoothEdit() As SmoothEditPreferences
        Get
            Return _SmoothEdit
        End Get
        Set(ByVal value As SmoothEditPreferences)
            _SmoothEdit = value
        End Set
    End Property


    Private _Favourites As New FavouritesPreferences
    Public Property Favourites() As FavouritesPreferences
        Get
            Return _Favourites
        End Get
        Set(ByVal value As FavouritesPreferences)
            _Favourites = value
        End Set
    End Property


    Private _QuickRecorder As New QuickRecorderPreferences
    Public Property QuickRecorder() As QuickRecorderPreferences
        Get
            Return _QuickRecorder
        End Get
        Set(ByVal value As QuickRecorderPreferences)
            _QuickRecorder = value
        End Set
    End Property


    Private _LogItems As New LogItemPreferences
    Public Property LogItems() As LogItemPreferences
        Get
            Return _LogItems
        End Get
        Set(ByVal value As LogItemPreferences)
            _LogItems = value
        End Set
    End Property


    Private _ScheduleEdit As New ScheduleEditPreferences
    Public Property ScheduleEdit() As ScheduleEditPreferences
        Get
            Return _ScheduleEdit
        End Get
        Set(ByVal value As ScheduleEditPreferences)
            _ScheduleEdit = value
        End Set
    End Property


    Private _SocialMedia As New SocialMediaPreferences
    Public Property SocialMedia() As SocialMediaPreferences
        Get
            Return _SocialMedia
        End Get
        Set(ByVal value As SocialMediaPreferences)
            _SocialMedia = value
        End Set
    End Property


End Class
