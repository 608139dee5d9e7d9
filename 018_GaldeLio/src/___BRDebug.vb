Imports System.IO
Imports System.Reflection
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Windows

Imports Microsoft.Win32

Imports System.Threading
Imports System.Collections.Concurrent
Imports System.Runtime.CompilerServices

Imports System.Windows.Controls
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Diagnostics.CodeAnalysis

Imports System.Timers

Imports GaldeLio.Common6

''' **************************************************************************************************************************
''' <summary>
''' Version 2022-02-21.1100
''' 
''' Universal debugging module specifically coded for client-based GaldeLio Applications
''' - supports entry and exit tracing of methods, e.g.
'''      ___BRDebug.EnterMethod()
'''   and exits as
'''      ___BRDebug.ExitMethod()
''' </summary>
''' **************************************************************************************************************************
Public Class ___BRDebug

    ''' <summary>
    ''' Enable audit to console if console available
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub EnableLoggingToConsole()
        ' This sets the flag on the current shared config only. A later InitDebug with a different
        ' config replaces it, unless /LogToConsole is also on that command line.
        _SharedConfig.LogToConsole = True
    End Sub

    ' NOTE DEBUG parameter applied at [A] and again at [B] for different purposes:
    '      [A] COMPILE-time attribute - if DEBUG directive is OFF//NONE during compile then calls to WaitForDebugger are not compiled in
    '      [B] RUNTIME clause - if command line arguments is NOTHING then IGNORE
    ''' <summary>
    ''' Waiting for a debugger to attach, behaviour is controlled by commandline argument /WaitForDebugger
    ''' </summary>
    ''' <remarks></remarks>
    <System.Diagnostics.Conditional("DEBUG")> Private Shared Sub WaitForDebugger()
        ' Because of the Conditional attribute, calls are removed entirely from builds without
        ' DEBUG. At run time, no arguments means no wait.
        If SharedConfig?.CommandLineArgs Is Nothing Then Return
        ' locate /WAITFORDEBUGGER supporting both forward slash and standalone, case-agnostic options
        If SharedConfig.CommandLineArgs.Any(Function(s)
                                                ' Only one leading slash is removed. After trimming
                                                ' and upper-casing, "/WaitForDebugger" and
                                                ' "waitfordebugger" both match.
                                                If s.StartsWith("/") Then s = Right(s, s.Length - 1)
                                                Return s.ToUpper().Trim() = "WAITFORDEBUGGER"
                                            End Function) Then
            ' Need to poll for whether Debugger attached here
            ' Choosing a max wait of 60 seconds, spinning at 0.05 seconds delay, waiting for debugger to attach
            Const cMAX_WAIT_MS As Long = 60000
            Dim waiting As Stopwatch = Stopwatch.StartNew()
            ' This polls every 50 ms for up to 60000 ms, about 1200 checks. On timeout it returns
            ' without breaking.
            Do Until Debugger.IsAttached
                If waiting.ElapsedMilliseconds > cMAX_WAIT_MS Then Return
                Thread.Sleep(50)
            Loop
            ' Once attached, the debugger stops here, before initialisation continues.
            Debugger.Break()
        End If
    End Sub

    ''''Needed for InitDebug
    ' paths
    Private Shared _FilePath As New StringBuilder("")

    ' DebugMode
    Private Shared _DebugMode As DebugMode = DebugMode.Off
    ''' <summary>
    ''' This is kept in step with _DebugMode only by the DebugMode setter. Assigning _DebugMode
    ''' directly would leave this stale.
    ''' </summary>
    Private Shared _DebugEnabled As Boolean = False

    ''' <summary>
    ''' InitDebug replaces this instance wholesale, so flags set on the old instance are lost.
    ''' </summary>
    Private Shared _SharedConfig As New DebugConfig


    ' number of spaces to indent by, per indent level
    Private Const INDENT_SIZE = 4
    ''' <summary>
    ''' This counts indent levels, not spaces. At INDENT_SIZE 4 the deepest printed indent is 100
    ''' spaces.
    ''' </summary>
    Private Const MAX_INDENT_SPACES = 25
    ''' <summary>
    ''' At most three inner exceptions are written after the outer one.
    ''' </summary>
    Private Const EXCEPTION_DIG_LEVEL As Integer = 3

    ' should the code waste time tracking (probably re-)initialisations
    Private Shared _Initialising As Boolean = False
    Private Shared _Initialised As Boolean = False

    ' default to false, can be enabled by caller using SetAsynchronousWriteMode
    Private Shared _AsynchronousWriteMode As Boolean = False

    ' Same for .AddUnhandledExceptionHandlers
    Private Shared _StartupFilePath As String


    ' handler is defined for AppDomain.CurrentDomain.UnhandledException
    Private Shared _CreatedEventHandlers As Boolean
    ''' <summary>
    ''' This must be True before InitDebug reaches the startup branch. Setting it later hooks
    ''' nothing.
    ''' </summary>
    Public Shared Property AddUnhandledExceptionHandlers As Boolean


    ' _IndentLevel allows for greater complexity in how messages are appended;
    ' var is updated between Append calls, leading to subsequent use of incremented/decremented .<nnn> for output
    Private Shared _IndentLevel As Long = 0

    ' Dont write to file each time, push messages onto concurrent queue and flush periodically
    Private Shared _LogQueue As New ConcurrentQueue(Of DebugEntryStruct)

    ' Flush timer - gives logger a "write periodically" approach (plus stop/drain on demand)
    Private Shared _FlushTimer As Timers.Timer
    ''' <summary>
    ''' This one lock serialises every file append and every change to _FlushTimer.
    ''' </summary>
    Private Shared ReadOnly _DebugLockObject As New Object()
    ''' <summary>
    ''' This is the debounce delay for async writes. Non-positive values passed to
    ''' SetAsynchronousWriteMode are ignored.
    ''' </summary>
    Private Shared _FlushInterval As TimeSpan = TimeSpan.FromMilliseconds(250)
    ''' <summary>
    ''' 0 means idle and 1 means a flush is running. It is an Integer so Interlocked.Exchange can
    ''' use it.
    ''' </summary>
    Private Shared _IsFlushing As Integer = 0 ' semaphore for Timer.Elapsed

    ' Enter/Exit prefixes
    Public Const ENTER_PREFIX As String = "=> "
    Public Const EXIT_PREFIX As String = "<= "

    ''' <summary>
    ''' This is empty when logging was off at initialisation. It prefixes console output and names
    ''' the per-process folder.
    ''' </summary>
    Private Shared _AppName As String = ""

    ''' ------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Initialise processing
    ''' </summary>
    ''' ------------------------------------------------------------------------------------------
    Public Shared Sub InitDebug()
        ' This reuses the current shared config. It does nothing once initialised, because
        ' forceReInitialise is False.
        InitDebug(SharedConfig, False)
    End Sub

    ''' ----------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Initialise processing
    ''' </summary>
    ''' <param name="commandLineArgs">not nothing overrides determined commandline settings</param>
    ''' ----------------------------------------------------------------------------------------------------
    Public Shared Sub InitDebug(commandLineArgs As List(Of String))
        InitDebug("", commandLineArgs, Nothing, Nothing, False)
    End Sub

    ''' ----------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Initialise processing
    ''' 
    ''' PLEASE NOTE THE SIGNATURE FOR THIS OVERLOAD ORDINARILY WOULD EXCLUDE
    ''' THE OPTIONAL PARAMETERS AND EXPOSE ONLY MANDATORY PARAMETERS:
    ''' 
    '''    Public Shared Sub InitDebug(byRef customFilePart As String, byRef commandLineArgs as List(Of String))
    ''' </summary>
    ''' ----------------------------------------------------------------------------------------------------
    Public Shared Sub InitDebug(ByRef customFilePart As String, ByRef commandLineArgs As List(Of String))
        InitDebug(customFilePart, commandLineArgs, Nothing, Nothing, False)
    End Sub

    ''' ----------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Initialise processing
    ''' </summary>
    ''' <param name="customFilePart">not nothing then componenent of the debugFileName</param>
    ''' <param name="commandLineArgs">not nothing overrides determined commandline settings</param>
    ''' <param name="forceDebugMode">hasValue overrides determined commandline settings</param>
    ''' <param name="debugFilesPath">not nothing overrides determined debug files location</param>
    ''' <param name="forceReInitialise">when TRUE forces re-initialisation (only applies
    '''     when <see cref="IsInitialised()"/> is TRUE</param>
    ''' ----------------------------------------------------------------------------------------------------
    Public Shared Sub InitDebug _
            (ByRef customFilePart As String, ByRef commandLineArgs As List(Of String),
             forceDebugMode As Nullable(Of DebugMode), debugFilesPath As String, forceReInitialise As Boolean)
        ' Each call builds a new config, which becomes the shared one.
        InitDebug(New DebugConfig(customFilePart, commandLineArgs, forceDebugMode, debugFilesPath), forceReInitialise)
    End Sub

    ''' ----------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Initialise processing
    ''' </summary>
    ''' <param name="config">not nothing overrides defaults and determined settings</param>
    ''' <param name="forceReInitialise">when TRUE forces re-initialisation (only applies
    '''     when <see cref="IsInitialised()"/> is TRUE</param>
    ''' ----------------------------------------------------------------------------------------------------
    Public Shared Sub InitDebug(config As DebugConfig, forceReInitialise As Boolean)

        Dim commandLogMode As Boolean = False
        Dim processImageName As String = String.Empty
        ' re-initialisations only happen when forced
        If Not forceReInitialise AndAlso (_Initialised OrElse _Initialising) Then Return
        ' config is parameter or fallback field setting
        If config Is Nothing Then config = _SharedConfig
        ' FALL-BACK config is a new default config
        If config Is Nothing Then config = New DebugConfig

        ' This must come before any DebugMode assignment below, because the DebugMode setter
        ' writes ForceDebugMode into _SharedConfig, and that has to be this config.
        _SharedConfig = config  ' <== ALWAYS allocate to _SharedConfig
        '
        _Initialising = True

        ' initialise default file path
        _FilePath = New StringBuilder("")

        Dim processStartTime As DateTime = Now

        ' even if programmatically forced, user mode entry honoured here;  enable mode only if -NOT- user forced off
        If config.CommandLineArgs IsNot Nothing Then

            ' A forced mode other than Off skips this whole loop, so /BRPROCESSNAME= and
            ' /DebugPath= are also not read in that case. A forced Off can still be raised by the
            ' user's command line.
            If Not config.ForceDebugMode.HasValue OrElse config.ForceDebugMode.Value = DebugMode.Off Then
                For Each argument As String In config.CommandLineArgs
                    ' note case should be preserved for FilePart
                    Select Case argument.ToUpper()
                        ' Arguments are matched upper-cased, so "/debug" and "debug" both count.
                        ' When DEBUG and DEBUGMAX are both given, the later one wins.
                        Case "DEBUG", "/DEBUG"
                            ' "user"/useful level debug, audit messages and debug info
                            config.ForceDebugMode = DebugMode.User
                        Case "DEBUGMAX", "/DEBUGMAX"
                            ' lowest level detail capture, all inc low level calls etc
                            config.ForceDebugMode = DebugMode.Max
                        ' DEBUGOFF wins over any DEBUG or DEBUGMAX, whatever their order, because
                        ' it is applied after the loop.
                        Case "DEBUGOFF", "/DEBUGOFF"
                            ' nothing whatsoever; absolutely zilcho audits files etc
                            commandLogMode = True
                        Case Else
                            ' determine if there's an alternative process name or file location specified
                            If argument.StartsWith("/BRPROCESSNAME=") Then
                                Dim idx As Integer = argument.IndexOf("=")
                                ' The value keeps its case. An empty value leaves processImageName
                                ' blank, so the running process name is used instead.
                                If idx > -1 Then processImageName = argument.Substring(idx + 1)
                            ElseIf argument.StartsWith("/DebugPath=", StringComparison.InvariantCulture) Then
                                Dim idx As Integer = argument.IndexOf("=", StringComparison.InvariantCulture)
                                ' A non-blank path here makes the registry block below get skipped
                                ' entirely, including its DebugMode and async settings.
                                If idx > -1 Then config.DebugFilesPath = argument.Substring(idx + 1)
                            End If
                    End Select

                Next
            End If
            ' Covers older style as well as preference
            If config.CommandLineArgs.Any(Function(s)
                                              ' This is checked even when the loop above was
                                              ' skipped. It needs the leading slash, in any case.
                                              Return s.Equals("/LogToConsole", StringComparison.InvariantCultureIgnoreCase)
                                          End Function) Then
                EnableLoggingToConsole()
            End If
        End If

        ' Forced ModeOff takes precedence
        If commandLogMode Then
            ' The setter also stores Off into config.ForceDebugMode, which the registry check
            ' below relies on through commandLogMode.
            DebugMode = DebugMode.Off
        Else
            ' Standard processing
            If config.ForceDebugMode.HasValue AndAlso Not config.ForceDebugMode.Value = DebugMode.Off Then
                ' This branch only ever sets a mode, never clears one. A re-initialisation without
                ' a forced mode keeps whatever DebugMode was already in effect.
                DebugMode = config.ForceDebugMode.Value
            End If
        End If

        ' The registry under HKLM is consulted only when no debug path was supplied. A missing key
        ' or any read error leaves the defaults.
        If String.IsNullOrWhiteSpace(config.DebugFilesPath) Then
            Try
                Using subkey As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\GaldeLio")
                    If subkey IsNot Nothing Then

                        ' detect/assign debug mode
                        If Not commandLogMode AndAlso Not config.ForceDebugMode.HasValue Then
                            ' The registry mode applies only when neither the command line nor the
                            ' caller chose one.
                            Dim tempDebugMode = CType(subkey.GetValue("DebugMode", DebugMode.Off), DebugMode)
                            ' Values at or below Off are ignored, and values above Max are clamped
                            ' to Max.
                            If tempDebugMode > DebugMode.Off Then
                                If tempDebugMode > DebugMode.Max Then tempDebugMode = DebugMode.Max
                                DebugMode = tempDebugMode
                            End If
                        End If

                        ' detect/assign debug folder path
                        config.DebugFilesPath = subkey.GetValue("DebugPath", "").ToString().Trim()

                        ' detect/assign asynchronous write mode
                        Dim asyncWriteMode As Boolean = CBool(subkey.GetValue("DebugAsynchronousWriteMode", 0))
                        ' Any non-zero DWORD turns async mode on. It takes effect through
                        ' SetAsynchronousWriteMode at the end of initialisation.
                        config.AsynchronousWriteMode = asyncWriteMode
                    End If
                End Using
            Catch ex As Exception
                ' ignore all errors, just use default instead
            End Try
        End If

        If String.IsNullOrWhiteSpace(config.DebugFilesPath) Then
            ' This falls back to the system drive. For example, WINDIR of C:\Windows gives
            ' C:\DebugFiles.
            config.DebugFilesPath = Environment.GetEnvironmentVariable("WINDIR").Substring(0, 2) & System.IO.Path.DirectorySeparatorChar & "DebugFiles"
        End If

        ' Ensure file path ends with a \ so .append's work ok
        If Not config.DebugFilesPath.ToString().EndsWith(System.IO.Path.DirectorySeparatorChar) Then
            ' The trailing separator lets the process-name and subfolder parts below be appended
            ' as directory levels.
            config.DebugFilesPath &= System.IO.Path.DirectorySeparatorChar
        End If

        ' save it
        _FilePath.Append(config.DebugFilesPath)

        ' now add application-specific prefix folder if we are doing a real debug run
        If DebugMode > 0 Then

            ' reinit app name
            _AppName = ""

            ' If a -target- folder is not specified then try using defaults:
            ' - Process name (if available)
            ' - Executing assembly name
            Dim appDebugFilesSubDirectory As String = Nothing
            Dim appAssemblyName As String = Nothing

            ' Process lookup runs only when /BRPROCESSNAME= gave no name. The real process start
            ' time then replaces the fallback Now.
            If String.IsNullOrWhiteSpace(processImageName) Then
                Try
                    Using pThis As Process = Process.GetCurrentProcess()
                        processStartTime = pThis.StartTime
                        processImageName = pThis.ProcessName
                        ' strip .vshost - ugly default implementation
                        If processImageName > "" Then
                            Const vshost As String = ".vshost"
                            If processImageName.EndsWith(vshost, System.StringComparison.InvariantCultureIgnoreCase) Then
                                ' This turns "App.vshost" into "App", so a run under the debugging
                                ' host logs to the same folder as a normal run.
                                processImageName = processImageName.Remove(processImageName.Length - vshost.Length)
                            End If
                            ' make safe!
                            processImageName = SanitiseFilename(processImageName)
                        End If
                    End Using
                Catch ex As Exception
                    ' squelch!
                End Try
            End If

            ' Use provided name if available
            _AppName = processImageName

            ' note that -target- folder will always feature in the active debug folder if it's available
            If Not String.IsNullOrWhiteSpace(_AppName) Then _FilePath.Append(_AppName & System.IO.Path.DirectorySeparatorChar)

            ' The subfolder is sanitised, so separators in it cannot add extra directory levels.
            appDebugFilesSubDirectory = SanitiseFilename(If(config?.AppDebugFilesSubDirectory, ""))

            ' use embedded application-specific folder -inside- debug folder
            If appDebugFilesSubDirectory > "" Then _FilePath.Append(appDebugFilesSubDirectory & System.IO.Path.DirectorySeparatorChar)

            ' catch missing actual debug files location
            ' The combination "DebugFiles/--MyApplication--/--MyApplication.SubFolder--" may not exist
            Dim debugFilesDirectory As String = _FilePath.ToString()

            ' If the folder cannot be created, logging is turned off. The rest of this block,
            ' including the startup entry, still runs.
            If Not Directory.Exists(debugFilesDirectory) Then
                Try
                    Directory.CreateDirectory(debugFilesDirectory)
                Catch ex As Exception
                    ' ON FAILURE DISABLE DEBUG OUTPUT (keeps everything working)
                    DebugMode = DebugMode.Off
                End Try
            End If

            ' file name prefix is the executing assembly name
            appAssemblyName = String.Empty
            If String.IsNullOrWhiteSpace(appAssemblyName) Then
                Try
                    ' This is the assembly this class is compiled into, not necessarily the entry
                    ' .exe.
                    appAssemblyName = Assembly.GetExecutingAssembly().GetName().Name
                Catch ex As Exception
                    ' squelch!
                End Try
            End If
            If String.IsNullOrWhiteSpace(appAssemblyName) Then appAssemblyName = "UnknownApplication"

            ' The assembly name is the log file name prefix, not a folder, so no separator follows
            ' it.
            _FilePath.Append(appAssemblyName)

            ' Startup log entry:
            '   - The process started at <startTime>, with command line and environment info
            '   - Entry ONLY written when the calling assembly is an .exe
            Try
                ' GetCallingAssembly is the direct caller of this overload. When entered through
                ' the other InitDebug overloads, that is this class's own assembly. The startup
                ' entry is then written only if that assembly is an .exe. The unhandled-exception
                ' handler is hooked inside this same branch, at most once.
                Dim callingAssemblySource As String = Assembly.GetCallingAssembly().Location
                If System.IO.Path.GetExtension(callingAssemblySource).Equals(".exe", StringComparison.InvariantCultureIgnoreCase) Then
                    Dim startMessage As New StringBuilder($"Started at {processStartTime}, command line: ")
                    If config.CommandLineArgs IsNot Nothing Then
                        startMessage.AppendLine()
                        For Each arg As String In config.CommandLineArgs
                            startMessage.Append($"{arg} ")
                        Next
                    End If
                    ' add environment info to debug file
                    startMessage.AppendLine()
                    startMessage.AppendLine($"Computer:{Environment.MachineName}")
                    startMessage.AppendLine($"OS Version:{System.Environment.OSVersion.ToString()}")
                    startMessage.AppendLine($"Processors: {System.Environment.ProcessorCount}")
                    ' Log the startup message.
                    LogStartup(_FilePath.ToString & "." & System.DateTime.Now.ToString("yyyyMMdd") & ".Startup.log", startMessage.ToString)
                    ' Handle unhandled exceptions from AppDomain.CurrentDomain
                    If AddUnhandledExceptionHandlers AndAlso Not _CreatedEventHandlers Then AddExceptionHandlers()
                End If
            Catch ex As Exception
            End Try
        End If


        ' snaffle these changes back into the debugging config so making changes via the public property reflect in the access variables
        _SharedConfig.ForceDebugMode = DebugMode

        ' Accept and enforce the change from the shared config
        SetAsynchronousWriteMode(_SharedConfig.AsynchronousWriteMode)

        ' Initialisation complete
        _Initialised = True

        ' Initialisation phase complete
        _Initialising = False

    End Sub
    Private Shared Sub LogStartup(filePath As String, content As String)
        ' The path is recorded before the write, so the unhandled-exception handler targets it
        ' even if this first write fails.
        _StartupFilePath = filePath
        Try
            File.AppendAllText(filePath, content)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns the name of the executing assembly, or an empty string on failure
    ''' </summary>
    Private Shared Function GetWpfComponentName() As String
        ' NOT INTERESTED IN ERRORS HERE....
        Try
            Return System.Reflection.Assembly.GetExecutingAssembly().GetName().Name
        Catch ex As Exception
            ' Just shrug
        End Try
        Return String.Empty
    End Function

    Private Shared Sub AddExceptionHandlers()
        _CreatedEventHandlers = True
        ' Registration happens once per process, guarded by _CreatedEventHandlers. The handler
        ' writes to the startup log, not the daily trace log.
        AddHandler AppDomain.CurrentDomain.UnhandledException, AddressOf AppDomainUnhandledException
    End Sub

    Private Shared Sub AppDomainUnhandledException(sender As Object, e As UnhandledExceptionEventArgs)
        Try
            Dim s As New StringBuilder($"{Now} UNHANDLED EXCEPTION: ")
            If e.ExceptionObject IsNot Nothing AndAlso TypeOf e.ExceptionObject Is Exception Then
                Dim ex As Exception = CType(e.ExceptionObject, Exception)
                s.AppendLine($"Type: {ex.GetType().Name}")
                s.AppendLine($"Message: {ex.Message}")

                '' Grab some exceptional information!
                Dim digCount As Integer = 1
                Dim t As System.Text.StringBuilder = New StringBuilder()
                Dim inEx As Exception = ex.InnerException
                While inEx IsNot Nothing
                    t.Append($"INNER EXCEPTION {digCount}: {inEx.Message}{System.Environment.NewLine}{inEx.StackTrace}{System.Environment.NewLine}")
                    digCount += 1
                    If digCount > EXCEPTION_DIG_LEVEL Then Exit While
                    inEx = inEx.InnerException
                End While
                ' HRESULT is printed as eight hex digits, so -2147024894 prints as 0x80070002.
                s.AppendLine($"HRESULT: 0x{ex.HResult.ToString("X8")}")
                s.AppendLine($"Source: {ex.Source}")
                s.AppendLine("StackTrace:")
                s.AppendLine(ex.StackTrace)
                s.Append(t.ToString())
            End If
            ' If no startup entry was ever logged, _StartupFilePath is Nothing. The append then
            ' throws and is swallowed, so nothing is recorded.
            File.AppendAllText(_StartupFilePath, s.ToString())
        Catch ex As Exception

        End Try
    End Sub

    Public Shared ReadOnly Property AsynchronousWriteMode As Boolean
        Get
            Return _AsynchronousWriteMode
        End Get
    End Property

    ''' ----------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' QUESTION: Has the shared debug engine been initialised?
    ''' </summary>
    ''' ----------------------------------------------------------------------------------------------------
    Public Shared Function IsInitialised() As Boolean
        Return _Initialised
    End Function

    Public Shared Property DebugMode As DebugMode
        Get
            Return _DebugMode
        End Get
        Set(ByVal value As DebugMode)
            ' Setting the mode also stores it as ForceDebugMode on the current shared config. A
            ' later InitDebug with that config treats it as user-forced.
            _DebugMode = value
            _DebugEnabled = Not _DebugMode = 0
            _SharedConfig.ForceDebugMode = value
        End Set
    End Property
    Public Shared ReadOnly Property DebugEnabled As Boolean
        Get
            Return _DebugEnabled
        End Get
    End Property

    ''' ----------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Get the shared config instance. If modified ensure you call <see cref="___BRDebug.InitDebug(DebugConfig, Boolean)"/> with the modifications
    ''' </summary>
    ''' ----------------------------------------------------------------------------------------------------
    Public Shared ReadOnly Property SharedConfig As DebugConfig
        Get
            Return _SharedConfig
        End Get
    End Property

    ''' ----------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Clean up old debug files under DebugPath
    ''' </summary>
    ''' <remarks>
    ''' The maximum age in days is read from the registry value ExpireDebugsAfterDays (default 10).
    ''' </remarks>
    ''' ----------------------------------------------------------------------------------------------------
    Public Shared Sub Cleanup()
        ' This is the default retention when the registry value is missing or unreadable.
        Dim maxDebugFileAgeDays As Integer = 10
        Try
            Using subkey As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\GaldeLio", False)
                ' When the key is absent, subkey is Nothing. GetValue then throws, and the catch
                ' keeps 10 days.
                maxDebugFileAgeDays = CInt(subkey.GetValue("ExpireDebugsAfterDays", maxDebugFileAgeDays))
            End Using

        Catch ex As Exception
            ' squelch and use default value
        End Try
        ___BRDebug.Cleanup(System.TimeSpan.FromDays(maxDebugFileAgeDays))
    End Sub

    ''' ----------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Clean up debug files older than the specified age
    ''' </summary>
    ''' ----------------------------------------------------------------------------------------------------
    Public Shared Sub Cleanup(ByVal maxDebugFileAge As TimeSpan)
        ' Cleanup starts from the base debug folder and searches all subfolders, so it removes old
        ' logs of every application logging there, startup logs included.
        If String.IsNullOrWhiteSpace(___BRDebug.SharedConfig.DebugFilesPath) Then Exit Sub
        Dim files() As String
        Try
            files = Directory.GetFiles(___BRDebug.SharedConfig.DebugFilesPath, "*.log", SearchOption.AllDirectories)
            For Each debugFile As String In files
                Try
                    Dim fi As New FileInfo(debugFile)
                    ' Example: with 10 days, a file last written 11 days ago is deleted. An age of
                    ' zero or less deletes every .log not dated in the future.
                    If (fi.LastWriteTimeUtc + maxDebugFileAge) < Now.ToUniversalTime Then
                        ' The 10 ms pause after each delete means 1000 deletions take at least 10
                        ' seconds. A file that cannot be read or deleted is skipped.
                        File.Delete(debugFile)
                        'pace it just a smidge in case this is a really big folder
                        System.Threading.Thread.Sleep(10)
                    End If

                Catch ex As Exception
                End Try
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' ----------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Append an exception (and up to three inner exceptions) to the log at the current debug level
    ''' </summary>
    ''' ----------------------------------------------------------------------------------------------------
    Public Shared Sub AppendException2(ByVal ex As Exception)
        ' Logging at the current mode means the entry always passes the level check while logging
        ' is enabled.
        AppendException(DebugMode, ex)
    End Sub

    ''' ----------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Append an exception (and up to three inner exceptions) to the log at the given debug level
    ''' </summary>
    ''' ----------------------------------------------------------------------------------------------------
    Public Shared Sub AppendException2(ByVal ex As Exception, ByVal mode As DebugMode)
        AppendException(mode, ex)
    End Sub

    ''' ----------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Append an exception (and up to three inner exceptions) to the log at the given debug level
    ''' </summary>
    ''' ----------------------------------------------------------------------------------------------------
    Public Shared Sub AppendException(ByVal mode As DebugMode, ByRef ex As Exception)
        ' Level, enabled state and null are checked before any text is built, so a filtered
        ' exception costs nothing.
        If _DebugEnabled = False Or _DebugMode = DebugMode.Off Then Exit Sub
        If mode > _DebugMode Then Exit Sub
        If ex Is Nothing Then Exit Sub

        Dim digCount As Integer = 1
        Dim inEx As Exception
        ' Example: "EXCEPTION: IOException: Disk full" followed by the stack trace on the next
        ' line.
        Dim exceptionText As New StringBuilder(String.Format("EXCEPTION: {3}: {0}{1}{2}{1}", ex.Message, Environment.NewLine, ex.StackTrace, ex.GetType().Name))
        inEx = ex.InnerException
        While inEx IsNot Nothing
            exceptionText.Append(String.Format("INNER EXCEPTION {0}: {4}: {1}{2}{3}{2}", digCount, inEx.Message, Environment.NewLine, inEx.StackTrace, inEx.GetType().Name))
            digCount += 1
            ' digCount starts at 1, so inner exceptions 1, 2 and 3 are written and the loop stops
            ' before a fourth.
            If digCount > EXCEPTION_DIG_LEVEL Then Exit While
            inEx = inEx.InnerException
        End While
        Append(exceptionText.ToString(), mode)
    End Sub


    ''' ----------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' QUESTION: Should any writes to the debug log be ASYNCHRONOUS (runs in the background). 
    ''' By default no - _unless_ is specified ASYNC in the registry.
    ''' </summary>
    ''' ----------------------------------------------------------------------------------------------------
    Public Shared Sub SetAsynchronousWriteMode(ByVal enabled As Boolean, Optional flushInterval As TimeSpan? = Nothing)
        ' A new interval is stored here and reaches the timer on the next Append or re-arm, not at
        ' once.
        _AsynchronousWriteMode = enabled

        ' Set flush interval if supplied
        If flushInterval.HasValue AndAlso flushInterval.Value > TimeSpan.Zero Then
            _FlushInterval = flushInterval.Value
        End If

        If enabled Then
            EnsureFlushTimerCreated()
        Else
            ' When back to sync, stop the timer and write out any entries already queued
            FlushAsyncLogs()
        End If
    End Sub

    ''' ----------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Ensure Timer exists and is configured with current flush interval
    ''' </summary>
    ''' ----------------------------------------------------------------------------------------------------
    Private Shared Sub EnsureFlushTimerCreated()
        ' Create flush timer only if not yet allocated
        If _FlushTimer IsNot Nothing Then Exit Sub

        SyncLock _DebugLockObject
            ' This is checked again inside the lock because two threads can pass the unlocked
            ' check together. Only one timer and one handler are ever attached.
            If _FlushTimer Is Nothing Then
                ' System.Timers.Timer rejects intervals of zero or less, so 1 ms is the floor. The
                ' timer is created stopped and starts on the first queued Append.
                _FlushTimer = New Timers.Timer(System.Math.Max(1, _FlushInterval.TotalMilliseconds))
                ' The timer is one-shot, so each flush is scheduled by Append or by the re-arm
                ' after a flush. It never repeats on its own.
                _FlushTimer.AutoReset = False ' fire once, then re-enable by Enqueue logic
                AddHandler _FlushTimer.Elapsed, AddressOf OnFlushTimerElapsed
            End If
        End SyncLock
    End Sub

    ' Delegate implementation of flush
    Private Shared Sub OnFlushTimerElapsed(sender As Object, e As ElapsedEventArgs)
        ' Avoid re-entrancy
        If Interlocked.Exchange(_IsFlushing, 1) = 1 Then Exit Sub
        ' We must take ownership of the semaphore to avoid .elapsed being entered more than once at a time

        Try
            FlushQueuedLogs()

            ' If more items queued during flush, ensure timer will fire again
            If Not _LogQueue.IsEmpty Then
                ' Keep timer armed; if it was disabled due to event dispatch, re-enable
                Try
                    ' Entries queued while the flush ran would otherwise wait for the next Append
                    ' to re-arm the one-shot timer.
                    SyncLock _DebugLockObject
                        If _FlushTimer IsNot Nothing Then
                            _FlushTimer.Interval = System.Math.Max(1, _FlushInterval.TotalMilliseconds)
                            _FlushTimer.Stop()
                            _FlushTimer.Start()
                        End If
                    End SyncLock
                Catch
                    ' ignore
                End Try
            End If
        Catch
            ' swallow to prevent timer from being disabled permanently
        Finally
            ' This is released in Finally so a failed flush cannot block all later flushes.
            Interlocked.Exchange(_IsFlushing, 0)
        End Try
    End Sub

    ''' ----------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Drain the in-memory queue to disk
    ''' </summary>
    ''' ----------------------------------------------------------------------------------------------------
    Public Shared Sub FlushQueuedLogs()
        ' Drain queue and group by filename to reduce file handle churn
        If _LogQueue Is Nothing Then Exit Sub

        ' Case-insensitive keys match Windows path rules, so entries for one file written with
        ' different casing share one batch.
        Dim batches As New Dictionary(Of String, StringBuilder)(StringComparer.InvariantCultureIgnoreCase)
        Dim entry As DebugEntryStruct = Nothing

        ' ConcurrentQueue hands each entry to only one caller, so timer and manual flushes running
        ' together never write an entry twice. Order within a file follows dequeue order.
        Do While _LogQueue.TryDequeue(entry)
            Dim sb As StringBuilder = Nothing
            If Not batches.TryGetValue(entry.Filename, sb) Then
                sb = New StringBuilder(4096)
                batches(entry.Filename) = sb
            End If
            sb.Append(entry.Message)
        Loop

        For Each kvp In batches
            Try
                SyncLock _DebugLockObject
                    ' If the write fails for any reason other than a missing folder, that file's
                    ' whole batch is dropped, not re-queued.
                    File.AppendAllText(kvp.Key, kvp.Value.ToString())
                End SyncLock
            Catch ex As DirectoryNotFoundException
                ' Try to create directory and retry
                Try
                    Dim directoryName = Path.GetDirectoryName(kvp.Key)
                    If Not Directory.Exists(directoryName) Then
                        Directory.CreateDirectory(directoryName)
                    End If
                    SyncLock _DebugLockObject
                        File.AppendAllText(kvp.Key, kvp.Value.ToString())
                    End SyncLock
                Catch
                    ' swallow further errors
                End Try
            Catch
                ' ignore file write errors to avoid recursive logging
            End Try
        Next
    End Sub

    ''' ----------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Allow detaching of log handles (for file cleanup etc)
    ''' </summary>
    ''' ----------------------------------------------------------------------------------------------------
    Public Shared Sub FlushAsyncLogs()
        ' Ensure to flush before release; also stop timer so no further auto flushes
        Try
            ' The timer is stopped first so no timer flush starts during this drain. A later async
            ' Append re-arms it.
            SyncLock _DebugLockObject
                If _FlushTimer IsNot Nothing Then _FlushTimer.Stop()
            End SyncLock
        Catch
        End Try
        FlushQueuedLogs()
    End Sub

    ''' <summary>
    ''' This is one queued log write: the target file path and the fully formatted line.
    ''' </summary>
    Private Structure DebugEntryStruct
        Public Filename As String
        Public Message As String
        Public Sub New(filename As String, message As String)
            Me.Filename = filename
            Me.Message = message
        End Sub
    End Structure

    ''' ----------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Asynchronous implementation of ___BRDebug.Cleanup
    ''' Allow caller code to async it's own Cleanup processing (is more likely to happen at very start or very end of something)
    ''' </summary>
    ''' <returns>An awaitable task</returns>
    ''' ----------------------------------------------------------------------------------------------------
    <DebuggerStepThrough>
    Public Shared Async Function CleanupAsync() As Task
        Await Task.Run(AddressOf Cleanup)
    End Function

    ''' ----------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Asynchronous implementation of ___BRDebug.Cleanup
    ''' Allow caller code to async it's own Cleanup processing (is more likely to happen at very start or very end of something)
    ''' </summary>
    ''' <returns>An awaitable task</returns>
    ''' ----------------------------------------------------------------------------------------------------
    <DebuggerStepThrough>
    Public Shared Async Function CleanupAsync(ByVal maxDebugFileAge As TimeSpan) As Task
        Await Task.Run(Sub() Cleanup(maxDebugFileAge))
    End Function

    ''' ----------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Report an error to the user in the background
    ''' </summary>
    ''' <param name="prompt">The prompt (sentence that follows "There was a problem ").</param>
    ''' <param name="ex">An exception object (we'll try to read the description from it for you)</param>
    ''' <param name="silentMode"> whether to show a message box</param>
    ''' ----------------------------------------------------------------------------------------------------
    <DebuggerStepThrough>
    Public Shared Async Sub ReportErrorAsync(ByVal prompt As String, Optional ByVal ex As Exception = Nothing,
                                             Optional silentMode As Boolean = False)
        ' This is an Async Sub, so the caller gets no task and continues before the message is
        ' shown. The returned text is discarded.
        Await Task.Run(Sub() ReportError(Nothing, prompt, ex, silentMode, True))
    End Sub

    ''' ----------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Report an error to the user (and return that same message)
    ''' </summary>
    ''' <param name="prompt">The prompt (sentence that follows "There was a problem ").</param>
    ''' <param name="ex">An exception object (we'll try to read the description from it for you)</param>
    ''' <param name="silentMode"> whether to show a message box</param>
    ''' <returns>The generated prompt</returns>
    ''' ----------------------------------------------------------------------------------------------------
    Public Shared Function ReportError(ByVal prompt As String, Optional ByVal ex As Exception = Nothing,
                                       Optional silentMode As Boolean = False) As String
        Return ReportError(Nothing, prompt, ex, silentMode, True)
    End Function

    ''' ----------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Report an error ALWAYS IN FOREGROUND TOPMOST STYLE to the user (and return that same message)
    ''' </summary>
    ''' <remarks>
    ''' Method creates a new instance of a TOPMOST window to use as owner
    ''' </remarks>
    ''' <param name="prompt">The prompt (sentence that follows "There was a problem ").</param>
    ''' <param name="ex">An exception object (we'll try to read the description from it for you)</param>
    ''' <param name="silentMode"> whether to show a message box</param>
    ''' <param name="reportToMetrics"></param>
    ''' <returns>The generated prompt</returns>
    ''' ----------------------------------------------------------------------------------------------------
    Public Shared Function ReportErrorTopMost(ByVal prompt As String, ByVal ex As Exception,
                                              Optional silentMode As Boolean = False, Optional reportToMetrics As Boolean = True) As String
        ' Create a topmost window on the UI thread
        ' The window can only be created where the Dispatcher allows access
        Dim errMsg As String

        ' WPF windows belong to the thread that creates them, so the owner window is built on the
        ' dispatcher thread when one exists.
        If Application.Current Is Nothing OrElse Application.Current.Dispatcher.CheckAccess() Then
            Dim bWin As Window = Nothing
            Try
                ' Creating a Window throws on a non-STA thread. The box is then shown without an
                ' owner.
                bWin = New Window With {.Topmost = True}
            Catch ex0 As Exception
                ' squelch
            End Try
            Try
                errMsg = ReportError(bWin, prompt, ex, silentMode, reportToMetrics)
            Finally
                If bWin IsNot Nothing Then bWin.Close()
            End Try
        Else
            errMsg = Application.Current.Dispatcher.Invoke(Function()
                                                               Dim w As New Window With {.Topmost = True}
                                                               Try
                                                                   Return ReportError(w, prompt, ex, silentMode, reportToMetrics)
                                                               Finally
                                                                   w.Close()
                                                               End Try
                                                           End Function)

        End If

        'Return the error message
        Return errMsg
    End Function

    ''' ----------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Report an error to the user (and return that same message)
    ''' </summary>
    ''' <returns>The generated prompt</returns>
    ''' ----------------------------------------------------------------------------------------------------
    Public Shared Function ReportError(ByVal prompt As String, ByVal ex As Exception,
                                       ByVal silentMode As Boolean, ByVal reportToMetrics As Boolean) As String
        Return ReportError(Nothing, prompt, ex, silentMode, reportToMetrics)
    End Function

    ' ----------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Report an error to the user (and return that same message)
    ''' </summary>
    ''' <param name="ownerWindow">The calling window, if any.</param>
    ''' <param name="prompt">The prompt (sentence that follows "There was a problem ").</param>
    ''' <param name="ex">An exception object (we'll try to read the description from it for you)</param>
    ''' <param name="silentMode">If FALSE then show a message box, else not</param>
    ''' <returns>The generated prompt</returns>
    ''' ----------------------------------------------------------------------------------------------------
    Public Shared Function ReportError(ByVal ownerWindow As Object, ByVal prompt As String, ByVal ex As Exception,
                                       Optional ByVal silentMode As Boolean = False, Optional ByVal reportToMetrics As Boolean = True) As String
        ' Only with an exception is the error sent to the metrics tracker and written as a full
        ' exception entry.
        If ex IsNot Nothing Then
            ' track exception to Insights
            If reportToMetrics Then GaldeLio.Common6.Metrics.TrackException(ex, prompt,
                                                                                  Nothing, Nothing)
            Dim description As String = ex.Message
            ' The full exception, with stack traces, is written to the log. Only its Message
            ' reaches the user.
            ___BRDebug.AppendException2(ex)
            ' Usual processing
            Return ___BRDebug.ReportErrorInternal(ownerWindow, prompt, description, silentMode)
        Else
            ' No Exception, inline string processing
            Return ___BRDebug.ReportErrorInternal(ownerWindow, prompt, "", silentMode)
        End If
    End Function

    ' ----------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Report an error to the user and use that as the message (if it's passed)
    ''' </summary>
    ''' <param name="ownerWindow">The calling window, if any.</param>
    ''' <param name="prompt">The prompt (sentence that follows "There was a problem ").</param>
    ''' <param name="description">The reason you've given</param>
    ''' <param name="silentMode">If FALSE then show a message box, else not</param>
    ''' <returns>The generated prompt</returns>
    ''' ----------------------------------------------------------------------------------------------------
    Public Shared Function ReportError(ByVal ownerWindow As Object, ByVal prompt As String, ByVal description As String,
                                       ByVal silentMode As Boolean) As String
        Return ___BRDebug.ReportErrorInternal(ownerWindow, prompt, description, silentMode)
    End Function

    ' ----------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Report an error to the user and use that as the message (if it's passed).  
    ''' Always in FOREGROUND TOPMOST style
    ''' </summary>
    ''' <param name="prompt">The prompt (sentence that follows "There was a problem ").</param>
    ''' <param name="description">The reason you've given</param>
    ''' <param name="silentMode">If FALSE then show a message box, else not</param>
    ''' <returns>The generated prompt</returns>
    ''' ----------------------------------------------------------------------------------------------------
    Public Shared Function ReportErrorTopMost(ByVal prompt As String, ByVal description As String,
                                              ByVal silentMode As Boolean) As String
        ' The window is built on the calling thread without a dispatcher check, so this overload
        ' is for the UI thread.
        Dim bWin As New Window With {.Topmost = True}
        Try
            Return ___BRDebug.ReportErrorInternal(bWin, prompt, description, silentMode)
        Finally
            bWin.Close()
        End Try
    End Function


    ' ----------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Report an error to the user (and return that same message)
    ''' </summary>
    ''' <param name="prompt">The prompt (sentence that follows "There was a problem ").</param>
    ''' <param name="description">The reason you've given (text). Typed Object so that a call
    ''' passing Nothing for it takes the exception overload instead of being ambiguous.</param>
    ''' <param name="silentMode"> If FALSE then show a message box, else not</param>
    ''' <returns>The generated prompt</returns>
    ''' ----------------------------------------------------------------------------------------------------
    Public Shared Function ReportError(ByVal prompt As String, ByVal description As Object, Optional ByVal silentMode As Boolean = False) As String
        Return ___BRDebug.ReportErrorInternal(Nothing, prompt, CStr(description), silentMode)
    End Function

    ''' ----------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Report an error to the user (and return that same message)
    ''' </summary>
    ''' <param name="prompt">The prompt (sentence that follows "There was a problem ").</param>
    ''' <param name="description">The reason you've given</param>
    ''' <param name="silentMode"> whether to show a message box</param>
    ''' <returns>The generated prompt</returns>
    ''' ----------------------------------------------------------------------------------------------------
    <Obsolete("ReportError2 is deprecated, use overload of ReportError instead")>
    Public Shared Function ReportError2(ByVal prompt As String, ByVal description As String, ByVal silentMode As Boolean) As String
        Return ___BRDebug.ReportErrorInternal(Nothing, prompt, description, silentMode)
    End Function


    ''' ----------------------------------------------------------------------------------------------------
    ''' <summary>
    ''' Report an error to the user (and return that same message)
    ''' </summary>
    ''' <param name="ownerWindow">An owner window, if any, otherwise nothing</param>
    ''' <param name="prompt">The prompt (sentence that follows "There was a problem ")</param>
    ''' <param name="description">The reason you've given</param>
    ''' <param name="silentMode"> whether to show a message box</param>
    ''' <returns>The generated prompt</returns>
    ''' ----------------------------------------------------------------------------------------------------
    Private Shared Function ReportErrorInternal(ByVal ownerWindow As Object, ByVal prompt As String, ByVal description As String,
                                                ByVal silentMode As Boolean) As String
        prompt = If(prompt, "")
        description = (If(description, "")).Trim()
        Dim strError As String
        ' Example: "saving the schedule." with "Disk full" gives "There was a problem saving the
        ' schedule.", a blank line, then the description in quotes. Without the final period, the
        ' description follows the prompt on the same line, after a line of spaces.
        If prompt.Trim().EndsWith(".") Then
            If description > "" Then
                strError = $"There was a problem {prompt}" & vbCrLf & vbCrLf & $"The error's description was reported as: ""{description}"""
            Else
                strError = "There was a problem " & prompt
            End If
        Else
            prompt = prompt.Trim()
            If description > "" Then
                strError = "There was a problem " & prompt & " and the error's description was reported as:" & vbCrLf &
                           "                        " & vbCrLf & """" & description & """"
            Else
                strError = "There was a problem " & prompt
            End If
        End If
        ' The text is always logged, even in silent mode or when messages are suppressed.
        ___BRDebug.Append(strError)

        ' Requirement is user messagebox should be presented in foreground but without taking the top of the owner chain
        If Not silentMode AndAlso SharedConfig IsNot Nothing AndAlso Not SharedConfig.SuppressAllMessages Then
            Dim caption As String = ""
            Dim ownerWin As Window = Nothing
            Try
                ' GetEntryAssembly is Nothing in some hosts, which throws here. The catch then
                ' falls back to the full name or the fixed caption.
                Dim attrList As IList = Assembly.GetEntryAssembly().GetCustomAttributes(GetType(System.Reflection.AssemblyTitleAttribute), True)
                If (attrList IsNot Nothing) AndAlso (attrList.Count > 0) Then
                    ' retrieve asmAttribs(0).Title
                    caption = TryCast(attrList(0), System.Reflection.AssemblyTitleAttribute).Title
                Else
                    caption = Reflection.Assembly.GetEntryAssembly().GetName().FullName
                End If
            Catch ex1 As Exception
                If Assembly.GetEntryAssembly() IsNot Nothing Then
                    caption = Reflection.Assembly.GetEntryAssembly().GetName().FullName
                Else
                    caption = "GaldeLio Application"
                End If
            End Try

            ' An owner that is not a WPF Window is ignored, and the box is shown unowned.
            If ownerWindow IsNot Nothing Then ownerWin = TryCast(ownerWindow, Window)

            ' Show the message box on the UI thread
            If Application.Current Is Nothing OrElse Application.Current.Dispatcher.CheckAccess() Then
                If ownerWin IsNot Nothing Then
                    MessageBox.Show(ownerWin, strError, caption, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                Else
                    MessageBox.Show(strError, caption, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                End If
            Else
                ' Invoke blocks the calling thread until the user dismisses the box.
                Application.Current.Dispatcher.Invoke(Sub()
                                                          If ownerWin IsNot Nothing Then
                                                              MessageBox.Show(ownerWin, strError, caption, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                                                          Else
                                                              MessageBox.Show(strError, caption, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                                                          End If
                                                      End Sub)
            End If
        End If

        Return strError
    End Function

    ' substitute function replace all disallowed filename characters with an empty character
    Private Shared Function SanitiseFilename(filename As String, Optional replacementChar As String = "") As String
        Try
            ' This keeps whitespace, word characters, ".", "@" and "-". "my:app/1" becomes
            ' "myapp1". Null input throws inside Replace and yields an empty string.
            Return Regex.Replace(filename, "[^\s\w\.@-]", replacementChar)
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' ----------------------------------------------------------------------
    ''' <summary>
    ''' Enhanced stack trace
    ''' </summary>
    ''' ----------------------------------------------------------------------
    Public Shared Sub StackTrace()
        If _DebugEnabled Then
            ' The trace includes this method's own frame at the top. It is logged at User level.
            Dim myStackTrace As New System.Diagnostics.StackTrace
            Dim strstack As String = myStackTrace.ToString()
            ___BRDebug.Append(strstack)
        End If
    End Sub

    ''' ----------------------------------------------------------------------
    ''' <summary>
    ''' Appends the current method's name to the log file
    ''' (supported - ENTER methods of TEST build BR-Apps)
    ''' </summary>
    ''' 
    ''' ----------------------------------------------------------------------
    Public Shared Sub EnterMethod()
        If _DebugEnabled Then
            ' Increments indent so subsequent entries are indented until ExitMethod is called.
            Dim mInfo As System.Reflection.MethodBase = New System.Diagnostics.StackTrace().GetFrame(1).GetMethod()
            ' GetFrame(1) is the method that called EnterMethod. The stack walk runs on every call
            ' while logging is enabled.
            Dim strTitle As String = ENTER_PREFIX + mInfo.ReflectedType.Name + "." + mInfo.Name
            ___BRDebug.Append(strTitle, DebugMode.User, DebugIndent.IncrementBefore)
        End If


    End Sub

    ''' ----------------------------------------------------------------------
    ''' <summary>
    ''' Appends the current method's name to the log file
    ''' (supported - ENTER methods of TEST build BR-Apps)
    ''' </summary>
    ''' 
    ''' ----------------------------------------------------------------------
    Public Shared Sub EnterMethod(ByVal mode As DebugMode)
        If _DebugEnabled AndAlso Not (_DebugMode < mode) Then
            ' Increments indent so subsequent entries are indented until ExitMethod is called.
            Dim mInfo As System.Reflection.MethodBase = New System.Diagnostics.StackTrace().GetFrame(1).GetMethod()
            Dim strTitle As String = ENTER_PREFIX + mInfo.ReflectedType.Name + "." + mInfo.Name
            ___BRDebug.Append(strTitle, mode, DebugIndent.IncrementBefore)
        End If

    End Sub

    ''' ----------------------------------------------------------------------
    ''' <summary>
    ''' Appends the current method's name to the log file
    ''' Adds optional append message to the audit
    ''' (supported - ENTER methods of TEST build BR-Apps)
    ''' </summary>
    ''' 
    ''' ----------------------------------------------------------------------
    Public Shared Sub EnterMethod(ByRef appendMessage As String)
        If _DebugEnabled Then
            ' Increments indent so subsequent entries are indented until ExitMethod is called.
            Dim mInfo As System.Reflection.MethodBase = New System.Diagnostics.StackTrace().GetFrame(1).GetMethod()
            Dim strTitle As String = ENTER_PREFIX + mInfo.ReflectedType.Name + "." + mInfo.Name + " " + appendMessage
            ___BRDebug.Append(strTitle, DebugMode.User, DebugIndent.IncrementBefore)
        End If


    End Sub


    ''' ----------------------------------------------------------------------
    ''' <summary>
    ''' Appends the current method's name to the log file
    ''' Adds optional append message to the audit
    ''' (supported - ENTER methods of TEST build BR-Apps)
    ''' </summary>
    ''' 
    ''' ----------------------------------------------------------------------
    Public Shared Sub EnterMethod(ByVal mode As DebugMode, ByRef appendMessage As String)
        If _DebugEnabled AndAlso Not (_DebugMode < mode) Then
            ' Increments indent so subsequent entries are indented until ExitMethod is called.
            Dim mInfo As System.Reflection.MethodBase = New System.Diagnostics.StackTrace().GetFrame(1).GetMethod()
            Dim strTitle As String = ENTER_PREFIX + mInfo.ReflectedType.Name + "." + mInfo.Name + " " + appendMessage
            ___BRDebug.Append(strTitle, mode, DebugIndent.IncrementBefore)
        End If
    End Sub

    ''' ----------------------------------------------------------------------
    ''' <summary>
    ''' Appends the current method's name to the log file
    ''' (supported - EXIT methods of TEST build BR-Apps)
    ''' </summary>
    ''' 
    ''' ----------------------------------------------------------------------
    Public Shared Sub ExitMethod()
        If _DebugEnabled Then
            ' Decrements indent before this entry is written.
            Dim mInfo As System.Reflection.MethodBase = New System.Diagnostics.StackTrace().GetFrame(1).GetMethod()
            Dim strTitle As String = EXIT_PREFIX + mInfo.ReflectedType.Name + "." + mInfo.Name
            ' Decrementing first puts the EXIT line at the same indent as its matching ENTER line.
            ___BRDebug.Append(strTitle, DebugMode.User, DebugIndent.DecrementBefore)
        End If


    End Sub
    ''' ----------------------------------------------------------------------
    ''' <summary>
    ''' Appends the current method's name to the log file
    ''' (supported - EXIT methods of TEST build BR-Apps)
    ''' </summary>
    ''' 
    ''' ----------------------------------------------------------------------
    Public Shared Sub ExitMethod(ByVal mode As DebugMode)
        If _DebugEnabled AndAlso Not (_DebugMode < mode) Then
            ' Decrements indent before this entry is written.
            Dim mInfo As System.Reflection.MethodBase = New System.Diagnostics.StackTrace().GetFrame(1).GetMethod()
            Dim strTitle As String = EXIT_PREFIX + mInfo.ReflectedType.Name + "." + mInfo.Name
            ___BRDebug.Append(strTitle, mode, DebugIndent.DecrementBefore)
        End If

    End Sub


    ''' ----------------------------------------------------------------------
    ''' <summary>
    ''' Appends the current method's name to the log file
    ''' (supported - EXIT methods of TEST build BR-Apps)
    ''' </summary>
    ''' 
    ''' ----------------------------------------------------------------------
    Public Shared Sub ExitMethod(ByRef appendMessage As String)
        If _DebugEnabled Then
            ' Decrements indent before this entry is written.
            Dim mInfo As System.Reflection.MethodBase = New System.Diagnostics.StackTrace().GetFrame(1).GetMethod()
            Dim strTitle As String = EXIT_PREFIX + mInfo.ReflectedType.Name + "." + mInfo.Name + " " + appendMessage
            ___BRDebug.Append(strTitle, DebugMode.User, DebugIndent.DecrementBefore)
        End If


    End Sub
    ''' ----------------------------------------------------------------------
    ''' <summary>
    ''' Appends the current method's name to the log file
    ''' (supported - EXIT methods of TEST build BR-Apps)
    ''' </summary>
    ''' 
    ''' ----------------------------------------------------------------------
    Public Shared Sub ExitMethod(ByVal mode As DebugMode, ByRef appendMessage As String)
        If _DebugEnabled AndAlso Not (_DebugMode < mode) Then
            ' Decrements indent before this entry is written.
            Dim mInfo As System.Reflection.MethodBase = New System.Diagnostics.StackTrace().GetFrame(1).GetMethod()
            Dim strTitle As String = EXIT_PREFIX + mInfo.ReflectedType.Name + "." + mInfo.Name + " " + appendMessage
            ___BRDebug.Append(strTitle, mode, DebugIndent.DecrementBefore)
        End If

    End Sub

    ''' ----------------------------------------------------------------------
    ''' <summary>
    ''' Append the ENTER-prefixed entry tag to the log, as appropriate
    ''' </summary>
    ''' 
    ''' ----------------------------------------------------------------------
    Public Shared Sub EnterMethod2(Optional ByRef mode As DebugMode = DebugMode.User,
                                   Optional appendMessage As String = "",
                                   <CallerMemberName> Optional memberName As String = Nothing,
                                   <CallerFilePath> Optional sourcefilePath As String = Nothing,
                                   <CallerLineNumber> Optional sourceLineNumber As Integer = 0)

        If _DebugEnabled AndAlso Not (_DebugMode < mode) Then
            Dim mInfo As String = ""
            If Not String.IsNullOrEmpty(sourcefilePath) Then
                mInfo = System.IO.Path.GetFileNameWithoutExtension(sourcefilePath)
            End If
            ' The name comes from the source file name, not the type. In a partial class split
            ' across files, the prefix differs by file.
            Dim strTitle As String = ___BRDebug.ENTER_PREFIX + mInfo + "." + memberName + " " + appendMessage
            ___BRDebug.Append(strTitle, mode, DebugIndent.IncrementBefore)
        End If

    End Sub

    ''' ----------------------------------------------------------------------
    ''' <summary>
    ''' Append the EXIT-prefixed entry tag to the log, as appropriate
    ''' </summary>
    ''' 
    ''' ----------------------------------------------------------------------
    Public Shared Function ExitMethod2(Optional mode As DebugMode = DebugMode.User,
                                   Optional appendMessage As String = "",
                                   <CallerMemberName> Optional memberName As String = Nothing,
                                   <CallerFilePath> Optional sourcefilePath As String = Nothing,
                                   <CallerLineNumber> Optional sourceLineNumber As Integer = 0) As String

        If _DebugEnabled AndAlso Not (_DebugMode < mode) Then
            Dim mInfo As String = ""
            If Not String.IsNullOrEmpty(sourcefilePath) Then
                mInfo = System.IO.Path.GetFileNameWithoutExtension(sourcefilePath)
            End If
            Dim strTitle As String = ___BRDebug.EXIT_PREFIX + mInfo + "." + memberName + " " + appendMessage
            ___BRDebug.Append(strTitle, mode, DebugIndent.DecrementBefore)
        End If
        ' appendMessage is returned unchanged, whether or not anything was logged.
        Return appendMessage

    End Function

    ''' ----------------------------------------------------------------------
    ''' <summary>
    ''' Append a formatted log message at the given debug level
    ''' </summary>
    ''' <param name="mode"></param>
    ''' <param name="message"></param>
    ''' ----------------------------------------------------------------------
    Public Shared Sub AppendFormat(ByVal mode As DebugMode, ByRef message As String, ByVal ParamArray args() As Object)
        ' Formatting runs before the level check. message must be a valid composite format for
        ' args, or this throws even while logging is off.
        Dim msg As String = String.Format(message, args)
        ___BRDebug.Append(msg, mode)
    End Sub

    ''' ----------------------------------------------------------------------
    ''' <summary>
    ''' Append a log message at the given debug level
    ''' (overload for DebugMode first implemented with VB 2010)
    ''' </summary>
    ''' <param name="mode"></param>
    ''' <param name="message"></param>
    ''' ----------------------------------------------------------------------
    Public Shared Sub Append2(ByVal mode As DebugMode, ByRef message As String)
        Append(message, mode)
    End Sub

    ''' ----------------------------------------------------------------------
    ''' <summary>
    ''' Append a Detail/User log Message to the log file 
    ''' </summary>
    ''' <param name="message">The Message to be appended to the log file</param>
    ''' <param name="mode">The DebugMode at which to append to and create the log file (default = User)</param>
    ''' <param name="indent">The DebugIndent to indent and unindent by when logging this message,
    ''' as required. Acceptable Values are IncrementBefore, DecrementBefore, Reset, or DefaultIndent
    ''' if you do NOT want to change the indent at all (default)</param>
    Public Shared Sub Append(ByRef message As String,
                             Optional ByVal mode As DebugMode = DebugMode.User,
                             Optional ByVal indent As DebugIndent = DebugIndent.DefaultIndent)

        ' Both the enabled flag and the mode are checked because the flag is only kept in step
        ' through the DebugMode setter.
        If _DebugEnabled = False Or _DebugMode = DebugMode.Off Then Exit Sub
        ' ignore messages whose level is higher than that currently set
        If mode > _DebugMode Then Exit Sub

        Select Case indent

            Case DebugIndent.DefaultIndent
                ' indentation unchanged

            ' indentation is increased for future messages after the current message is written
            Case DebugIndent.IncrementBefore
                '

                ' Should be used before the current message is written; indentation is decreased for this _and_ all future messages.
            Case DebugIndent.DecrementBefore
                ' At zero the decrement is skipped, so an ExitMethod without a matching
                ' EnterMethod leaves the level at zero.
                If Interlocked.Read(_IndentLevel) > 0 Then Interlocked.Decrement(_IndentLevel)

                'Should be used if you want to ensure that the indenting will reset to zero prior to the
                'current Append()
            Case DebugIndent.Reset
                Interlocked.Exchange(_IndentLevel, 0)
        End Select

        Dim currentIndentLevel As Integer = 0

        ' prohibit a negative or overflowing indent level here
        Try
            ' Convert.ToInt32 throws OverflowException for a Long above Int32.MaxValue; the catch
            ' then keeps indent zero for this entry.
            currentIndentLevel = Convert.ToInt32(_IndentLevel)
        Catch ex As Exception
            ' ignore, use zero indent
        End Try
        If currentIndentLevel < 0 Then currentIndentLevel = 0


        ' Only the time of day is stamped on each line. The date is carried by the file name.
        Dim debugMsg As New StringBuilder(DateTime.Now.ToString("HH:mm:ss.fff"))

        ' add processing info to log file
        Try
            ' dont hold the process instance for longer than is essential
            Using pThis As Process = Process.GetCurrentProcess()
                With debugMsg
                    ' The memory and thread-count columns appear only at Max mode. Example at User
                    ' mode: "14:03:22.517 0008 => Form1.Load". At Max, working set and paged size
                    ' (each padded to 10) and the thread count (zero-padded to 3) come before the
                    ' thread id.
                    If Not (_DebugMode < DebugMode.Max) Then
                        .Append(" ")
                        .Append(pThis.WorkingSet64.ToString().PadLeft(10))
                        .Append(" ")
                        .Append(pThis.PagedMemorySize64.ToString().PadLeft(10))
                        .Append(" ")
                        .Append(pThis.Threads.Count.ToString().PadLeft(3, "0"c))
                    End If
                    .Append(" ")
                    ' The managed thread id is zero-padded to four digits, so id 8 prints as
                    ' "0008" and the columns line up.
                    .Append(Thread.CurrentThread.ManagedThreadId.ToString().PadLeft(4, "0"c))
                    .Append(" ")
                    ' pad the beginning of the line with SPACEs based on the current indent level
                    .Append(Space(currentIndentLevel * INDENT_SIZE))
                    .Append(message)
                    ' append a trailing line terminator
                    .Append(Environment.NewLine)
                End With
            End Using
        Catch ex As Exception
            ' just ignore; log here instead
            debugMsg.Append($" (PROCINFOEXCEPTION: {ex.ToString}) ")
        End Try

        ' determine AUDIT JOURNAL filename - needed for _both_ async and synchronous log file writes
        Dim strFilePath As New StringBuilder(_FilePath.ToString())
        With strFilePath
            ' The custom part is used only when it is not blank after trimming, but it is appended
            ' untrimmed.
            If SharedConfig?.CustomFilePart > "" AndAlso SharedConfig.CustomFilePart.Trim().Length > 0 Then
                .Append(".")
                .Append(SharedConfig.CustomFilePart)
            End If
            ' Example: a path of C:\DebugFiles\Proc\Asm with custom part "Part" gives
            ' C:\DebugFiles\Proc\Asm.Part.yyyyMMdd.log. The date comes from each Append, so the
            ' file rolls over at local midnight.
            .Append(".").Append(DateTime.Now.ToString("yyyyMMdd")).Append(".log")
        End With

        ' Echo to the console if enabled
        If _SharedConfig.LogToConsole Then Console.Write(_AppName & ":" & debugMsg.ToString())

        ' Async mode only queues the entry. The file name is worked out before queuing, so an
        ' entry keeps the day's file it was logged on even if it is flushed after midnight. The
        ' queue is written only by the flush timer, FlushQueuedLogs or FlushAsyncLogs.
        If _AsynchronousWriteMode Then

            ' queue the entry; the flush timer writes it out
            _LogQueue.Enqueue(
                New DebugEntryStruct(strFilePath.ToString(), debugMsg.ToString()))

            ' Ensure timer exists and set/reset next flush interval
            EnsureFlushTimerCreated()
            ' Reset due time for the one-shot flush
            Try
                ' Same lock as the file writes and the Elapsed handler, so Stop/Start here cannot
                ' interleave with the re-arm in OnFlushTimerElapsed or with
                ' SetAsynchronousWriteMode.
                SyncLock _DebugLockObject
                    If _FlushTimer IsNot Nothing Then
                        Dim nextDue As Double = System.Math.Max(1, _FlushInterval.TotalMilliseconds)
                        ' Push out further calls to the Elapsed delegate
                        If Not _FlushTimer.Interval.Equals(nextDue) Then _FlushTimer.Interval = nextDue
                        ' While the queue is small restart the timer, otherwise only make sure it is running
                        If _LogQueue.Count < 200 Then
                            _FlushTimer.Stop()
                            _FlushTimer.Start()
                        Else
                            If Not _FlushTimer.Enabled Then _FlushTimer.Start()
                        End If
                    End If

                End SyncLock
            Catch
                ' ignore scheduling failures
            End Try

        Else
            ' SYNCHRONOUS MODE
            Try
                ' File.AppendAllText opens and closes the file on every call. The lock keeps
                ' concurrent appenders and the async flush from writing the same file at once.
                SyncLock _DebugLockObject
                    File.AppendAllText(strFilePath.ToString(), debugMsg.ToString())
                End SyncLock
            Catch e As DirectoryNotFoundException
                ' the debug directory may have been removed since initialisation - create it and write again
                Try
                    ' get the parent directory path to pass to CreateDirectory() method 
                    Dim strFileDir As String = Path.GetDirectoryName(strFilePath.ToString())
                    ' A retry happens only when the directory is really missing. If it exists, the
                    ' entry is dropped.
                    If Not Directory.Exists(strFileDir) Then
                        Try
                            Directory.CreateDirectory(strFileDir)
                            SyncLock _DebugLockObject
                                File.AppendAllText(strFilePath.ToString(), debugMsg.ToString())
                            End SyncLock
                        Catch createEx As Exception
                            ' squelch since the logging shouldn't break the program...
                        End Try
                    End If
                Catch ex As Exception
                    ' squelch since the logging shouldn't break the program...
                End Try
            Catch ex As Exception
                ' squelch since the logging shouldn't break the program...
            End Try
        End If


        ' finalise indentation adjustments - increase indentlevel when IncrementBefore
        If indent = DebugIndent.IncrementBefore Then
            ' IncrementBefore only raises the level after the entry is written. The ENTER line
            ' prints at the caller's depth and the lines after it print one level deeper.
            Interlocked.Increment(_IndentLevel)
        End If


        ' reset the indent level when it grows too large
        If _IndentLevel > MAX_INDENT_SPACES Then
            ' The limit is compared with the level count, not with spaces. Level 25 prints 100
            ' spaces. The increment that reaches 26 drops back to 0 before anything prints at that
            ' depth.
            Interlocked.Exchange(_IndentLevel, 0)
        End If
    End Sub

End Class
