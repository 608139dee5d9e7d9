Imports System.IO
Imports GaldeLio.Common6

''' <summary>
''' An object to record records in log files
''' </summary>
Public Class AppLog

    ''' <summary>
    ''' Nothing until SetupLogging succeeds. AddToFile and AddRange skip the disk while it is unset.
    ''' </summary>
    Private _AppLogFileName As String
    ''' <summary>
    ''' This is incremented before each name attempt, so the first file of a day gets 001. It is
    ''' reset to 0 only on a date change.
    ''' </summary>
    Private _AppLogFileIndex As Int16

    Private _AppLogPath As String
    Private _AppLogLastDate As Date
    Private _Flags As FileFlags
    ''' <summary>
    ''' The flags combine to shape the file name. GetFiles, GetAllFiles and ReadLogItems must be
    ''' given the same flags to find those files again.
    ''' </summary>
    <Flags> Public Enum FileFlags
        None = 0
        UseUniqueFileIndex = &H1
        UseFilePerDay = &H2
        UseComputerName = &H4
        ' Members the callers use, numbered on from the ones above.
        Daily = &H8
        Normal = &H10
        FilterMethods = &H20
        LocalFile = &H40
        RemotingService = &H80
        EventLog = &H100
        LogFile = &H200
        CoreItems = &H400
        OwnItems = &H800
        OnlyMyriadFiles = &H1000
    End Enum

    ''' <summary>
    ''' A part of the File title that denotes a specific instance of Broadcast
    ''' </summary>
    ''' <remarks></remarks>
    Public FileTitleSuffix As String

    Private Const DEF_MAX_HISTORYITEMS_COUNT As Integer = 3000

    ''' <summary>
    ''' Only AddToRecentItems takes this lock. It guards the add and the trim against concurrent Add
    ''' and AddRange calls.
    ''' </summary>
    Private ReadOnly _RecentItemsLock As New Object
    ''' <summary>
    ''' A most recent records in the log.  It is updated each time a log message is added
    ''' </summary>
    Public ReadOnly RecentItems As New List(Of AppLogItemStruct)

#Region "Events"

    ''' <summary>
    ''' Raised once per batch by AddRange. Add raises ItemAdded instead, so listeners that need
    ''' every entry must handle both events.
    ''' </summary>
    Public Event ItemsAdded(ByVal sender As AppLog, ByVal items As List(Of AppLogItemStruct))
    Public Event ItemAdded(ByVal sender As AppLog, ByVal item As AppLogItemStruct)

#End Region

#Region "Support Functions"
    ''' <summary>
    ''' Returns the up to date physical log file name
    ''' </summary>
    ''' <returns></returns>
    Public Function GetLogFileName() As String
        Return _AppLogFileName
    End Function
#End Region

#Region "Recent records in the log records (RecentItems)"

    ''' <summary>
    ''' Places an log item in to the recent records log
    ''' </summary>
    ''' <param name="item">Item to add</param>
    ''' <remarks></remarks>
    Private Sub AddToRecentItems(ByVal item As AppLogItemStruct)
        SyncLock _RecentItemsLock
            RecentItems.Add(item)
            ' The trim runs while Count >= the limit, so the list holds at most 2999 items. Adding
            ' the 3000th item drops the oldest.
            While RecentItems.Count >= DEF_MAX_HISTORYITEMS_COUNT
                RecentItems.RemoveAt(0)
            End While
        End SyncLock
    End Sub

#End Region

#Region "Add to log"

    Public Sub Add(ByVal sourceType As AppLogItemStruct.SourceTypeEnum, ByVal details As String)
        Add(New AppLogItemStruct(sourceType, "", details))
    End Sub
    Public Sub Add(ByVal sourceType As AppLogItemStruct.SourceTypeEnum, ByVal sourceInfo As String, ByVal details As String)
        Add(New AppLogItemStruct(sourceType, sourceInfo, details))
    End Sub
    ''' <summary>
    ''' Places an log item in to the recent records log
    ''' </summary>
    ''' <param name="item">Item to add</param>
    ''' <remarks></remarks>
    Public Sub Add(ByVal item As AppLogItemStruct)
        ' An item stamped Date.MinValue is dropped entirely: it is not written, not kept and
        ' raises no event.
        If item.ItemDateTime = Date.MinValue Then Return
        ' Write failures are reported and swallowed, and before SetupLogging nothing is written.
        ' In both cases the item still reaches RecentItems and ItemAdded.
        AddToFile(item, True)
        AddToRecentItems(item)
        RaiseEvent ItemAdded(Me, item)
    End Sub

    ''' <summary>
    ''' Places a number of log items in to the log file, each with a time stamp, and in to the recent records log
    ''' </summary>
    ''' <param name="items">Items to add</param>
    ''' <remarks></remarks>
    Public Sub AddRange(ByVal items As List(Of AppLogItemStruct))
        ' Each line is stamped with the time of writing, not with item.ItemDateTime, so a whole
        ' batch shares nearly the same time.
        Const PrefixWithTime As Boolean = True
        ' Unlike Add, a batch sent before SetupLogging is discarded. It is not kept in RecentItems
        ' and no ItemsAdded event is raised.
        If _AppLogFileName <> "" Then
            ' See if we need to go to a new file
            If _AppLogLastDate <> Now.Date And (_Flags And FileFlags.UseFilePerDay) Then
                UpdateFileName()
            End If

            Dim fileText As New Text.StringBuilder
            With fileText
                For Each item In items
                    If PrefixWithTime Then
                        ' TimeSpan "hh" is the 0-23 hours part, giving e.g. 14:05:09. The date is
                        ' carried only by the file name.
                        fileText.Append(System.DateTime.Now.TimeOfDay.ToString("hh\:mm\:ss") & "|")
                    End If

                    ' Line layout is time|SourceType|SourceInfo|Details, the order ReadLogItems
                    ' parses back.
                    fileText.AppendFormat("{0}|{1}|{2}", item.SourceType.ToString, item.SourceInfo, item.Details)
                    ' Each item ends with a line break and AppendAllLines adds one more. A batch
                    ' of two items therefore writes three lines, the last one empty, which
                    ' ReadLogItems skips.
                    fileText.AppendLine()
                Next
            End With

            Try
                If _AppLogLockObject Is Nothing Then _AppLogLockObject = New Object
                ' This serialises appends from Add and AddRange on this instance only. Other
                ' instances or processes writing the same file are not covered.
                SyncLock _AppLogLockObject
                    ' Write All Lines to a file, or add lines to a file
                    File.AppendAllLines(_AppLogFileName, New String() {fileText.ToString()})
                End SyncLock
            Catch ex As Exception
                ___BRDebug.ReportError(String.Format(Localisation.My.Resources.GeneralResources.WritingAnEntry0ToLogFile1Text, fileText.ToString, _AppLogFileName), ex)
            End Try

            ' Now add in to the Logs Collection
            For Each item In items
                AddToRecentItems(item)
            Next
            RaiseEvent ItemsAdded(Me, items)
        End If
    End Sub

#End Region

#Region "Setup"

    Public Function SetupLogging(ByVal logPath As String, Optional flags As FileFlags = FileFlags.UseFilePerDay) As Boolean
        Return SetupLogging(logPath, "", flags, False)
    End Function
    Public Function SetupLogging(ByVal logPath As String, ByVal fileTitleSuffix As String, ByVal flags As FileFlags, ByVal silentMode As Boolean) As Boolean
        ___BRDebug.EnterMethod()

        If logPath = "" Then
            ___BRDebug.ExitMethod("No Log path specified")
            Return False
        End If

        ' A fresh lock object is created on each setup, so a write still holding the previous lock
        ' is not excluded by it.
        _AppLogLockObject = New Object
        _AppLogPath = logPath

        ' Ensure the directories for the file name exist
        Try
            System.IO.Directory.CreateDirectory(_AppLogPath)
        Catch ex As Exception
            ___BRDebug.ReportError(String.Format(Localisation.My.Resources.GeneralResources.CreatingLogFilePath0Text, _AppLogPath), ex, silentMode)
            ___BRDebug.ExitMethod("Failed to create path")
            Return False
        End Try

        _Flags = flags
        ' This is set before UpdateFileName so that setup does not reset the index. A second
        ' SetupLogging on the same day carries on from the previous index.
        _AppLogLastDate = Now.Date
        Me.FileTitleSuffix = fileTitleSuffix

        ' Must follow the assignments of flags and suffix, since both are part of the name.
        UpdateFileName()

        ' This first entry goes to the file only. It is not added to RecentItems and raises no
        ' event.
        AddToFile(New AppLogItemStruct(AppLogItemStruct.SourceTypeEnum.Internal, "", Localisation.My.Resources.GeneralResources.LogfileCreatedText), True)

        ___BRDebug.ExitMethod()
        Return True
    End Function

    Private Sub UpdateFileName()
        ' Parsed as (flags And UseFilePerDay) Or (date = Nothing). Without UseFilePerDay the setup
        ' date stays in the name.
        If _Flags And FileFlags.UseFilePerDay Or _AppLogLastDate = Nothing Then
            If _AppLogLastDate <> Now.Date Then
                _AppLogFileIndex = 0
                _AppLogLastDate = Now.Date
            End If
        End If

        Dim unique As Boolean
        Dim newName As String = ""
        ' Without UseUniqueFileIndex this runs once, and an existing file of that name is appended
        ' to. With it, taken names are skipped: if 001 and 002 exist, the result is 003.
        Do
            _AppLogFileIndex += 1S

            ' Shape: path\yyyy-MM-dd-computer-003-suffix.log. Each optional part appears only when
            ' its flag or suffix is set.
            newName = String.Format("{0}\{1}", _AppLogPath, _AppLogLastDate.ToString("yyyy-MM-dd"))
            If _Flags And FileFlags.UseComputerName Then
                newName &= "-" & My.Computer.Name
            End If
            If _Flags And FileFlags.UseUniqueFileIndex Then
                newName &= "-" & _AppLogFileIndex.ToString("000")
            End If
            If FileTitleSuffix > "" Then
                newName &= "-" & FileTitleSuffix
            End If
            newName &= ".log"
            unique = True
            If _Flags And FileFlags.UseUniqueFileIndex Then
                ' Ensure the filename doesn't already exist
                If File.Exists(newName) Then
                    unique = False
                End If
            End If
        Loop Until unique

        _AppLogFileName = newName

    End Sub

#End Region

    Private _AppLogLockObject As Object
    Private Sub AddToFile(ByVal item As AppLogItemStruct, ByVal prefixWithTime As Boolean)
        If _AppLogFileName = "" Then
            Return
        End If

        ' See if we need to go to a new file
        If _AppLogLastDate <> Now.Date And (_Flags And FileFlags.UseFilePerDay) Then
            UpdateFileName()
        End If

        ___BRDebug.Append("AppLog: " & item.ToString)

        Dim fileText As New Text.StringBuilder
        With fileText
            If prefixWithTime Then
                fileText.Append(Date.Now.TimeOfDay.ToString("hh\:mm\:ss") & "|")
            End If

            fileText.AppendFormat("{0}|{1}|{2}", item.SourceType.ToString, item.SourceInfo, item.Details)
        End With

        Try
            If _AppLogLockObject Is Nothing Then _AppLogLockObject = New Object
            SyncLock _AppLogLockObject
                ' Write All Lines to a file, or add lines to a file
                File.AppendAllLines(_AppLogFileName, New String() {fileText.ToString()})
            End SyncLock
        Catch ex As Exception
            ' Failures are reported here rather than thrown to the caller.
            ___BRDebug.ReportError(String.Format("writing an entry ('{0}') to the Log file '{1}'", fileText.ToString, _AppLogFileName), ex)
        End Try
    End Sub

#Region "File Handling Functions"


    ''' <summary>
    ''' Returns a list of files
    ''' </summary>
    ''' <param name="logPath">Base directory where all files can be located</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetFiles(ByVal logPath As String, startDate As Date, endDate As Date, fileFlags As FileFlags, Optional computerName As String = Nothing) As List(Of String)
        ' Builds one pattern per day, from startDate to endDate inclusive. tmpDate keeps
        ' startDate's time of day, so pass plain dates; a 10:00 start with a midnight end skips
        ' the end day.
        Dim fileTemplate As String
        Dim tmpDate As Date
        Dim foundFiles As New List(Of String)
        tmpDate = startDate
        Do While tmpDate <= endDate
            fileTemplate = tmpDate.ToString("yyyy-MM-dd")

            ' Any title suffix matches, as the pattern ends in "*".
            If (fileFlags And AppLog.FileFlags.UseComputerName) Then
                If computerName > "" Then
                    fileTemplate &= "-" & computerName
                Else
                    ' With no computer name given, files from every computer for that day match.
                    fileTemplate &= "-*"
                End If
            End If
            If (fileFlags And AppLog.FileFlags.UseUniqueFileIndex) Then
                fileTemplate &= "-???"
            End If
            fileTemplate &= "*.log"

            ' EnumerateFiles throws DirectoryNotFoundException if logPath is missing, and that is
            ' not caught here.
            Dim files = Directory.EnumerateFiles(logPath, fileTemplate)

            ' If we find any files then we add them to the list
            If (files.Count > 0) Then
                foundFiles.AddRange(files)
            End If
            tmpDate = tmpDate.AddDays(1)
        Loop
        Return foundFiles
    End Function
    ''' <summary>
    ''' Returns a list of files
    ''' </summary>
    ''' <param name="logPath">Base directory where all files can be located</param>
    ''' <param name="fileTitleSuffix">Optional file filter</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetAllFiles(ByVal logPath As String, fileTitleSuffix As String, fileFlags As FileFlags, Optional computerName As String = Nothing) As List(Of String)
        Dim fileTemplate As String
        Dim foundFiles As New List(Of String)
        ' The "*" matches any date, so every matching file in the folder is returned.
        fileTemplate = "*"
        If (fileFlags And AppLog.FileFlags.UseComputerName) Then
            If computerName > "" Then
                fileTemplate &= "-" & computerName
            Else
                fileTemplate &= "-*"
            End If
        End If
        If (fileFlags And AppLog.FileFlags.UseUniqueFileIndex) Then
            fileTemplate &= "-???"
        End If
        If fileTitleSuffix > "" Then
            fileTemplate &= "-" & fileTitleSuffix
        End If
        fileTemplate &= ".log"

        Dim files = Directory.EnumerateFiles(logPath, fileTemplate)

        ' If we find any files then we add them to the list
        If (files.Count > 0) Then
            foundFiles.AddRange(files)
        End If
        Return foundFiles
    End Function

#End Region

    Public Sub New()

    End Sub

    ''' <summary>
    ''' The argument is ignored, so this behaves like New().
    ''' </summary>
    <Obsolete("You must now use AppLogViewModel to provide an observable view of recent items")>
    Public Sub New(ByVal enableRecentHistory As Boolean)
    End Sub

#Region "Read log file"

    ''' <summary>
    ''' Returns items from a file that conforms to the AppLog file format
    ''' ONLY reads from simple pipe-delimited files, and expects the fields to be time, log type, source info and log detail
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ReadLogItems(ByVal logPath As String, ByVal logDate As Date, fileFlags As FileFlags, ByVal silentMode As Boolean) As List(Of AppLogItemStruct)
        ___BRDebug.EnterMethod2(DebugMode.Verbose, "logPath:" & logPath & ", logDate:" & logDate.ToString & ", flags: " & fileFlags.ToString, "ReadLogItems")

        ' No computer name is passed, so with UseComputerName the files of every computer for that
        ' day are merged.
        Dim files = GetFiles(logPath, logDate, logDate, fileFlags)

        If files Is Nothing OrElse Not files.Any Then
            ___BRDebug.ExitMethod2(DebugMode.Verbose, "No files found", "ReadLogItems")
            ' Returns Nothing rather than an empty list when no file exists for the day.
            Return Nothing
        End If

        Dim AllItems As New List(Of AppLogItemStruct)

        For Each filePath In files
            ' A file that fails to read yields Nothing and is skipped, while the others are still
            ' returned.
            Dim tmpItems = ReadLogItems(filePath, silentMode)
            If tmpItems IsNot Nothing AndAlso tmpItems.Count > 0 Then
                AllItems.AddRange(tmpItems)
            End If
        Next
        ___BRDebug.ExitMethod2(DebugMode.Verbose, "Returning " & AllItems.Count, "ReadLogItems")
        Return AllItems
    End Function

    ''' <summary>
    ''' Returns items from a file that conforms to the AppLog file format
    ''' ONLY reads from simple pipe-delimited files, and expects the fields to be time, log type, source info and log detail
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ReadLogItems(ByVal logfile As String, ByVal silentMode As Boolean) As List(Of AppLogItemStruct)
        ___BRDebug.EnterMethod2(DebugMode.Verbose, "logFile:" & logfile & "", "ReadLogItems")

        Dim logDate As Date = Date.MinValue
        Dim logName As String = Path.GetFileName(logfile)
        ' The date is taken from the name when it starts with "yyyy-MM-dd". Other names leave
        ' logDate at Date.MinValue.
        If (logName > "" AndAlso logName Like "####[-]##[-]##*") Then
            Date.TryParse(logName.Substring(0, 10), logDate)
        End If

        Try
            Dim AllItems As New List(Of AppLogItemStruct)

            Dim logContents = File.ReadAllText(logfile)
            If logContents > "" Then
                Dim allLines = Split(logContents, Environment.NewLine)

                For Each line In allLines
                    If line > "" Then
                        Dim newItem As New AppLogItemStruct(AppLogItemStruct.SourceTypeEnum.General, "", "")

                        ' See if we can get the time as the first field
                        Dim p As Long = 0
                        Dim item = ParseLine(line, 0, "|", p, True, True)
                        ' The first field counts as a time only when it looks like 14:05:09.
                        ' Otherwise it is read as the source type.
                        If item.Length = 8 AndAlso item.Substring(2, 1) = ":" Then
                            Try
                                newItem.ItemDateTime = logDate + TimeSpan.Parse(item)

                            Catch ex As Exception
                            End Try

                            If p > 0 Then
                                ' Get the log type
                                Dim logType = ParseLine(line, p + 1, "|", p, True, True)
                                If logType > "" Then
                                    ' The type is matched case-insensitively against the names
                                    ' written by SourceType.ToString.
                                    [Enum].TryParse(logType, True, newItem.SourceType)
                                End If
                            End If
                        Else
                            [Enum].TryParse(item, True, newItem.SourceType)
                        End If

                        If p > 0 Then
                            ' Get the source info
                            Dim logInfo = ParseLine(line, p + 1, "|", p, True, True)
                            newItem.SourceInfo = logInfo
                        End If

                        ' Everything from p to the end of the line becomes Details, so pipes
                        ' inside the details survive.
                        If p > 0 Then
                            ' Get all the rest as the details
                            newItem.Details = (line.Substring(p))
                        End If

                        AllItems.Add(newItem)
                    End If
                Next
            End If
            ___BRDebug.ExitMethod2(DebugMode.Verbose, "Returning " & AllItems.Count, "ReadLogItems")
            Return AllItems
        Catch ex As Exception
            ' Any read error discards the items parsed so far and returns Nothing.
            ___BRDebug.ReportError(Localisation.My.Resources.GeneralResources.ReadingEntriesFromLogFileText, ex, silentMode)
            Return Nothing
        End Try
    End Function

#End Region

End Class
