Imports GaldeLio.Common6
Imports GaldeLio.Common6.Logging
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.IO


Partial Public Class MyriadLog
    Implements ILog
    Implements INotifyPropertyChanged

#Region "REPORTS & RECONCILIATION"

#Region "REPORTS & RECONCILIATION - Append to Reconciliation file"

    ''' <summary>
    ''' Writes a single line to the Advert reconciliation logfile(s) (for remotely distributed reporting) (one play per log for an item, even if it's looping)
    ''' (NOTE: If using a remote rec log folder, implicitly caches to an internal local rec file then it will be sent to the remote server on the FTP/Dropbox upload timer)
    ''' </summary>
    ''' <param name="item"></param>
    ''' <param name="silentMode"></param>
    Public Async Function WriteAdvertPlayToReconciliationAsync(ByVal item As LogItem, ByVal silentMode As Boolean) As Task(Of Boolean)

        Const MethodDebugMode As DebugMode = DebugMode.Off

        ___BRDebug.EnterMethod2(MethodDebugMode, "")

        If item Is Nothing Then
            ___BRDebug.ExitMethod2(MethodDebugMode, "no item supplied")
            Return False
        End If

        Dim i As LogItem = item

        ' An item with no play time was never aired and is not logged.
        If i.PlayedDateTime <= Date.MinValue Then
            ___BRDebug.ExitMethod2(MethodDebugMode, "item had no PlayedDateTime")
            Return False
        End If

        Dim ChangeTimesToUTC As Boolean = _StationSettings.AdvertLogs.UseUTCForFilenames
        ' When UseUTCForFilenames is set this holds UTC, not local time. The same value picks the
        ' filename and stamps the log line.
        Dim InLocalTimes As Date = If(Not ChangeTimesToUTC, i.PlayedDateTime.ToLocalTime, i.PlayedDateTime.ToUniversalTime)

        ' Only the first related filename is written; any others are ignored.
        Dim PrimaryReconciliationLogFileName As String = StationSettings.AdvertLogs.GetRelatedFilenames(InLocalTimes).FirstOrDefault
        ' A missing filename counts as nothing to do, so it returns True rather than failing.
        If String.IsNullOrWhiteSpace(PrimaryReconciliationLogFileName) Then
            ___BRDebug.ExitMethod2(MethodDebugMode, "No Rec filename resolved")
            Return True
        End If

        ' PUT ITEM INTO OUR LOCAL REC LOG REGARDLESS (INCASE WE CAN'T SEND TO DESTINATION)
        Select Case StationSettings.AdvertLogs.LocationType
            Case LogFilesLocation.LocationTypeEnum.FTP
                ___BRDebug.Append("Ultimate destination is FTP '" & PrimaryReconciliationLogFileName & "'", MethodDebugMode, DebugIndent.None)
                Try
                    ' we bufferred the on-playout local Remote-destined RECon-log-filename into the LOGs/arrangement and can get back the same file as was used prior to uploading, but to get the PARENT dir, we have to resolve it
                    Dim NewFilename As String
                    Dim FtpUri As New Uri(PrimaryReconciliationLogFileName)
                    NewFilename = Path.Combine(_MyriadDatabase.FileLocations.Logs, "Adverts", "FTP") & FtpUri.LocalPath.Replace("/", "\")
                    PrimaryReconciliationLogFileName = NewFilename
                    ___BRDebug.Append("Local pre-upload location: '" & PrimaryReconciliationLogFileName & "' (from '" & _MyriadDatabase?.FileLocations?.Logs & "')", MethodDebugMode, DebugIndent.None)
                Catch ex As Exception
                    ___BRDebug.ReportError("processing the remote location to determine the local pre-upload location", ex, True, False)
                End Try
            Case LogFilesLocation.LocationTypeEnum.Dropbox
                ___BRDebug.Append("Ultimate destination is Dropbox '" & PrimaryReconciliationLogFileName & "'", MethodDebugMode, DebugIndent.None)
                Try
                    ' we bufferred the on-playout local Remote-destined RECon-log-filename into the LOGs/arrangement and can get back the same file as was used prior to uploading, but to get the PARENT dir, we have to resolve it
                    Dim NewFilename As String
                    Dim DropboxUri As New Uri(PrimaryReconciliationLogFileName)
                    ' This builds the local path the same way as the FTP case, but under
                    ' "Adverts\Dropbox".
                    NewFilename = Path.Combine(_MyriadDatabase.FileLocations.Logs, "Adverts", "Dropbox") & DropboxUri.LocalPath.Replace("/", "\")
                    PrimaryReconciliationLogFileName = NewFilename
                    ___BRDebug.Append("Local pre-upload location: '" & PrimaryReconciliationLogFileName & "' (from '" & _MyriadDatabase?.FileLocations?.Logs & "')", MethodDebugMode, DebugIndent.None)
                Catch ex As Exception
                    ___BRDebug.ReportError("processing the remote location to determine the local pre-upload location", ex, True, False)
                End Try
            Case Else
        End Select

        If String.IsNullOrWhiteSpace(PrimaryReconciliationLogFileName) Then
            ___BRDebug.ExitMethod2(MethodDebugMode, "No Rec filename resolved")
            Return True
        End If

        ' The caller gets control back here before any wait on the lock or any file I/O.
        Await Task.Yield()
        ' All appends to rec files are serialised through this semaphore. It is held from here
        ' until the Finally block releases it.
        Await _WriteAdRecLockSemaphore.WaitAsync()

        Try

        If _StationSettings.AdvertLogs.LocationType <> LogFilesLocation.LocationTypeEnum.Local Then

            Dim resolvedFilename = _MyriadDatabase.AdvertBreaksStorage.GetLocalAdLogFilename(PrimaryReconciliationLogFileName, _StationSettings.AdvertLogs.LocationType)
            ' The resolved local name is used only when it is non-empty; otherwise the staging
            ' path from above is kept.
            If resolvedFilename?.Result > "" Then
                PrimaryReconciliationLogFileName = resolvedFilename.Result
            End If

        End If

            Dim filed As String = ToInvariantString(i.MediaId)
            ' The media field is MediaId unless the settings ask for ExternalReference and a
            ' MediaItem is attached.
            If _StationSettings?.AdvertLogs IsNot Nothing AndAlso _StationSettings.AdvertLogs.MediaFieldIsExternalReference Then
                If i.MediaItem IsNot Nothing Then
                    filed = i.MediaItem.ExternalReference
                End If
            End If
            Dim LogLine As String = ScheduledLogFile.Adverts.CreateAutoFormatLogFileLine(InLocalTimes,
                                                                                         "",
                                                                                         filed,
                                                                                         i.ItemTitle,
                                                                                         i.ExtSchedulerReference,
                                                                                         i.PlayedLength,
                                                                                         "",
                                                                                         0,
                                                                                         Path.GetExtension(PrimaryReconciliationLogFileName))


            ' OK, so it's ALWAYS the local rec-file - and it MUST be local as nothing else is  appending-writable
            LogLine &= vbCrLf
            ' AppendAllText creates the file if it is missing, but its folder must already exist.
            ' Otherwise it throws, the error is reported and the method returns False.
            File.AppendAllText(PrimaryReconciliationLogFileName, LogLine)

            ___BRDebug.ExitMethod2(MethodDebugMode, "")
            Return True

        Catch ex As Exception
            ' silentMode is passed through to the error report.
            ___BRDebug.ReportError(String.Format(My.Resources.DatabaseResources.WritingAnEntryToAdvertReconciliationFile0Text, PrimaryReconciliationLogFileName), ex, silentMode, False)
            ___BRDebug.ExitMethod2(MethodDebugMode, "Failed")
            Return False

        Finally
            _WriteAdRecLockSemaphore.Release()
        End Try

    End Function

#End Region


#End Region

End Class
