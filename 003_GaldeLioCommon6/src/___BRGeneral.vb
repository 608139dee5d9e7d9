Imports System.IO
Imports System.Reflection
Imports System.Security.Principal
Imports System.Text.RegularExpressions
Imports System.Windows

''' <summary>
''' General helpers the whole suite shares: the running application's names and version, its local
''' files folders, and file, folder and disk checks. Callers in some parts use the short name
''' BRGeneral.
''' </summary>
Public Class ___BRGeneral

    ''' <summary>
    ''' Results of CheckDirectoryIsValid; 0 is success, whatever name a caller gives it.
    ''' </summary>
    Public Enum CheckDirectoryResultsEnum
        Success = 0
        ValidButMissing = 1
        InvalidPath = 2
        ''' <summary>No path was given.</summary>
        IsEmpty = 3
        ' Names callers give success.
        IsValid = Success
        DirectoryExists = Success
    End Enum

    ''' <summary>
    ''' The assembly that started the process, or this one where a host gives none.
    ''' </summary>
    Private Shared Function GetApplicationAssembly() As Assembly
        Return If(Assembly.GetEntryAssembly(), Assembly.GetExecutingAssembly())
    End Function

    ''' <summary>
    ''' The title for dialogs: the application's AssemblyTitle, else its product name.
    ''' </summary>
    Public Shared Function GetApplicationTitle() As String
        Dim title = GetApplicationAssembly().GetCustomAttribute(Of AssemblyTitleAttribute)()
        If title IsNot Nothing AndAlso title.Title > "" Then Return title.Title
        Return GetApplicationProductName()
    End Function

    ''' <summary>
    ''' The application's AssemblyProduct, else its assembly name.
    ''' </summary>
    Public Shared Function GetApplicationProductName() As String
        Dim product = GetApplicationAssembly().GetCustomAttribute(Of AssemblyProductAttribute)()
        If product IsNot Nothing AndAlso product.Product > "" Then Return product.Product
        Return GetApplicationAssembly().GetName().Name
    End Function

    ''' <summary>
    ''' The application's version as major.minor.build.revision.
    ''' </summary>
    Public Shared Function GetApplicationVersionString() As String
        Return GetApplicationAssembly().GetName().Version.ToString()
    End Function

    ''' <summary>
    ''' The application's AssemblyInformationalVersion, else its version; with includeVersionWhenMissing
    ''' False a missing informational version gives "".
    ''' </summary>
    Public Shared Function GetApplicationInformationalVersion(includeVersionWhenMissing As Boolean) As String
        Dim info = GetApplicationAssembly().GetCustomAttribute(Of AssemblyInformationalVersionAttribute)()
        If info IsNot Nothing AndAlso info.InformationalVersion > "" Then Return info.InformationalVersion
        Return If(includeVersionWhenMissing, GetApplicationVersionString(), "")
    End Function

    ''' <summary>
    ''' The folder holding the profiles' local files (CommonApplicationData\GaldeLio\Profiles), or
    ''' one profile's folder inside it.
    ''' </summary>
    Public Shared Function GetLocalFilesDirectory(Optional profileName As String = "") As String
        Dim root As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\GaldeLio\Profiles"
        If String.IsNullOrWhiteSpace(profileName) Then Return root
        Return root & "\" & profileName
    End Function

    Public Shared Function CheckFileExists(filename As String) As Boolean
        If String.IsNullOrWhiteSpace(filename) Then Return False
        Try
            Return File.Exists(filename)
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The length of the file in bytes, or -1 when it is missing or can't be read.
    ''' </summary>
    Public Shared Function GetFileLength(filename As String) As Long
        Try
            Dim fi As New FileInfo(filename)
            If Not fi.Exists Then Return -1
            Return fi.Length
        Catch ex As Exception
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' A new unique file name with the given extension ("wav" or ".wav") in the temporary folder.
    ''' </summary>
    Public Shared Function GetTempFilename(extension As String) As String
        Return GetTempFilename(Path.GetTempPath(), extension)
    End Function

    ''' <summary>
    ''' A new unique file name with the given extension in the given folder (the temporary folder
    ''' when none is given).
    ''' </summary>
    Public Shared Function GetTempFilename(directory As String, extension As String) As String
        If String.IsNullOrWhiteSpace(directory) Then directory = Path.GetTempPath()
        extension = If(extension, "").Trim()
        If extension > "" AndAlso Not extension.StartsWith(".") Then extension = "." & extension
        Return Path.Combine(directory, Guid.NewGuid().ToString("N") & extension)
    End Function

    ''' <summary>
    ''' Replaces each character that is not a word character, whitespace, ".", "@" or "-".
    ''' </summary>
    Public Shared Function SanitiseFilename(filename As String, Optional replacementChar As String = "") As String
        If filename Is Nothing Then Return String.Empty
        Return Regex.Replace(filename, "[^\s\w\.@-]", If(replacementChar, ""))
    End Function

    ''' <summary>
    ''' Checks a folder path without creating it: Success when it exists, ValidButMissing when it is
    ''' a well-formed rooted path (drive letter or network share) that is not there, else
    ''' InvalidPath. Callers create a missing folder themselves, after asking where they may.
    ''' </summary>
    Public Shared Function CheckDirectoryIsValid(folderPath As String, silentMode As Boolean) As CheckDirectoryResultsEnum
        If String.IsNullOrWhiteSpace(folderPath) Then Return CheckDirectoryResultsEnum.InvalidPath
        Try
            If folderPath.IndexOfAny(Path.GetInvalidPathChars()) >= 0 OrElse Not Path.IsPathRooted(folderPath) Then Return CheckDirectoryResultsEnum.InvalidPath
            Dim fullPath As String = Path.GetFullPath(folderPath)
            If Directory.Exists(fullPath) Then Return CheckDirectoryResultsEnum.Success
            Return CheckDirectoryResultsEnum.ValidButMissing
        Catch ex As Exception
            Return CheckDirectoryResultsEnum.InvalidPath
        End Try
    End Function

    ''' <summary>
    ''' As above; with reportEmpty an empty path gives IsEmpty rather than InvalidPath, so a
    ''' settings screen can ask for a location before judging one.
    ''' </summary>
    Public Shared Function CheckDirectoryIsValid(folderPath As String, silentMode As Boolean, reportEmpty As Boolean) As CheckDirectoryResultsEnum
        If reportEmpty AndAlso String.IsNullOrWhiteSpace(folderPath) Then Return CheckDirectoryResultsEnum.IsEmpty
        Return CheckDirectoryIsValid(folderPath, silentMode)
    End Function

    ''' <summary>
    ''' The local name of the Everyone group (S-1-1-0), which differs by Windows language.
    ''' </summary>
    Public Shared Function GetEveryoneSecurityGroupName() As String
        Dim everyone As New SecurityIdentifier(WellKnownSidType.WorldSid, Nothing)
        Return everyone.Translate(GetType(NTAccount)).Value
    End Function

    ''' <summary>
    ''' True when another process of this application's name runs for the same user session; the
    ''' user is told unless silentMode.
    ''' </summary>
    Public Shared Function IsApplicationAlreadyRunning(silentMode As Boolean) As Boolean
        Using current As Process = Process.GetCurrentProcess()
            Dim others = Process.GetProcessesByName(current.ProcessName).Where(Function(p) p.Id <> current.Id AndAlso p.SessionId = current.SessionId).ToList()
            If others.Count = 0 Then Return False
            ___BRDebug.Append($"{current.ProcessName} is already running", DebugMode.Normal, DebugIndent.None)
            If Not silentMode Then
                MessageBox.Show($"{GetApplicationTitle()} is already running.", GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Information)
            End If
            Return True
        End Using
    End Function

    ''' <summary>
    ''' True when the system drive has at least requiredBytes free; otherwise the user is told
    ''' unless silentMode.
    ''' </summary>
    Public Shared Function CheckAvailableSystemDiskSpace(requiredBytes As Long, silentMode As Boolean) As Boolean
        Dim systemRoot As String = Path.GetPathRoot(Environment.GetFolderPath(Environment.SpecialFolder.System))
        If String.IsNullOrEmpty(systemRoot) Then systemRoot = Path.GetPathRoot(Path.GetTempPath())
        Dim freeBytes As Long
        Try
            freeBytes = New DriveInfo(systemRoot).AvailableFreeSpace
        Catch ex As Exception
            ' a drive that can't be read is not a reason to stop
            Return True
        End Try
        If freeBytes >= requiredBytes Then Return True
        ReportError($"starting {GetApplicationTitle()}.", $"there are only {freeBytes:N0} bytes free on drive {systemRoot}, and {requiredBytes:N0} are needed", silentMode)
        Return False
    End Function

    ''' <summary>
    ''' Black or white, whichever reads better on the given background.
    ''' </summary>
    Public Shared Function GetIdealTextColor(backgroundColor As System.Windows.Media.Color) As System.Windows.Media.Color
        ' perceived brightness, weighting green over red over blue
        Dim brightness As Double = backgroundColor.R * 0.299 + backgroundColor.G * 0.587 + backgroundColor.B * 0.114
        Return If(brightness > 140, System.Windows.Media.Colors.Black, System.Windows.Media.Colors.White)
    End Function

    ''' <summary>
    ''' The given colour at half brightness, keeping its alpha.
    ''' </summary>
    Public Shared Function GetHalfColour(color As System.Windows.Media.Color) As System.Windows.Media.Color
        Return System.Windows.Media.Color.FromArgb(color.A, CByte(color.R \ 2), CByte(color.G \ 2), CByte(color.B \ 2))
    End Function

End Class

''' <summary>
''' The short name under which part of the suite calls the same shared members as ___BRGeneral.
''' </summary>
Public Class BRGeneral
    Inherits ___BRGeneral
End Class
