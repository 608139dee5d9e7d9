' Deletes expired items from the "Recycle" subfolder of the main media location and of each
' additional media location, and can total the size of the items it keeps and store that as a
' duration. Each recycle folder holds first-level subfolders whose digits are matched against
' media ranges that may override the retention period. Inside those, each item folder's name is
' parsed as a date and compared with the current UTC time plus the retention hours. Expired item
' folders are deleted, then empty first-level folders are removed. A failure on one folder is
' reported and the scan moves on.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.IO
Imports System.Text.RegularExpressions
Imports GaldeLio.Common6
Imports GaldeLio.Common6.General
Imports GaldeLio.Common6.Text
Imports GaldeLio.MyriadDatabaseCore6.Media
Imports FluentFTP


Partial Public Class MyriadMedia
    Implements Media.IMedia
    Implements INotifyPropertyChanged

#Region "Recycle Folder"
    ''' <summary>
    ''' Returns False when settings are missing, cleanup is disabled or cancellation is seen
    ''' mid-scan, and True otherwise, even if some folders failed; emptyRecycleBin deletes items
    ''' whatever their age.
    ''' </summary>
    Public Async Function CleanupMediaRecycleFolderAsync(updateRecycleSpaceUsed As Boolean, emptyRecycleBin As Boolean, token As Threading.CancellationToken) As Task(Of Boolean)
        ___BRDebug.EnterMethod2(_DebugMode, $"updateRecycleSpaceUsed:{updateRecycleSpaceUsed}, emptyRecycleBin:{emptyRecycleBin}")

        Dim db = _MyriadDatabase
        If db?.DatabaseSettings?.Media Is Nothing Then ___BRDebug.ExitMethod2(_DebugMode, "No MyriadDatabase Object") : Return False

        If db.DatabaseSettings.Media.UseDeleteRecycledItemsAfterDays = False Then
            ___BRDebug.ExitMethod2(_DebugMode, "Media Recycle cleanup disabled")
            Return False
        End If

        Await Task.Yield()

        ' Settings are checked again after the yield because the database may have closed in the
        ' meantime.
        If db.DatabaseSettings?.Media Is Nothing Then
            ___BRDebug.ExitMethod2(_DebugMode, "Database has closed")
            Return False
        End If

        Dim Ranges = Await db.Media.ReadMediaRangesAsync
        If Ranges IsNot Nothing Then
            ' Only ranges with the override flag remain, so a folder in a range without it keeps
            ' the global age.
            Ranges.RemoveAll(Function(range) range.Settings.UseRecycleOverride = False)
        End If

        Dim recycleAge = Max(db.DatabaseSettings.Media.DeleteRecycledItemsAfterDays, 1) 'We want a minimum of 1 day for Media items
        Dim folders = New List(Of String)({db.FileLocations.Media})

        If db?.FileLocations?.AdditionalMediaLocations IsNot Nothing AndAlso db.FileLocations.AdditionalMediaLocations.Count > 0 Then
            folders.AddRange(db.FileLocations.AdditionalMediaLocations.Select(Function(l) l.Path))
        End If

        Dim TotalRecycleSpaceUsed As Long

        For Each folder In folders
            ' Skips Nothing and empty paths, since VB string comparison treats Nothing as "".
            If folder > "" Then
                Dim recycleFolderPath As String = Path.Combine(folder, "Recycle")

                ' Any result other than IsValid skips this location entirely.
                Select Case CheckDirectoryIsValid(recycleFolderPath, True)
                    Case CheckDirectoryResultsEnum.IsValid
                        'ok
                    Case Else
                        Continue For
                End Select

                Try
                    For Each recycleDayFolder In Directory.EnumerateDirectories(recycleFolderPath, "*.*", SearchOption.TopDirectoryOnly)
                        ' Keeps only the digits of the folder name, e.g. "R1200" gives 1200; a
                        ' name with no digits gives 0.
                        Dim recycleRangeMediaId = Val(Regex.Replace(Path.GetFileName(recycleDayFolder), "[^0-9]", ""))
                        Dim recycleTimeInHours = recycleAge * 24 'We want a minimum of at least 1 day here

                        If Ranges IsNot Nothing Then
                            ' The first range containing the id supplies its RecycleHours in place
                            ' of the default.
                            Dim range = Ranges.Where(Function(r) r.StartId <= recycleRangeMediaId AndAlso recycleRangeMediaId <= r.EndId).Select(Function(r) r).FirstOrDefault
                            If range IsNot Nothing Then recycleTimeInHours = range.Settings.RecycleHours
                        End If

                        If token.IsCancellationRequested Then Return False
                        Try
                            For Each mediaFolderPath In Directory.EnumerateDirectories(recycleDayFolder)
                                If token.IsCancellationRequested Then Return False
                                Dim recycleCheck = ParseDate(Path.GetFileName(mediaFolderPath))

                                ' Unless emptying, an item is kept when its name yields no date or
                                ' its age is within the retention, e.g. a folder dated 10:00 with
                                ' 48 hours is kept until 10:00 UTC two days later; kept items are
                                ' only sized when updateRecycleSpaceUsed is set.
                                If emptyRecycleBin = False AndAlso (recycleCheck <= Nothing OrElse DateTime.UtcNow <= recycleCheck.AddHours(recycleTimeInHours)) Then
                                    If updateRecycleSpaceUsed = False Then Continue For
                                    Dim directorySize = Await GetDirectorySizeAsync(mediaFolderPath)
                                    If directorySize > 0 Then
                                        TotalRecycleSpaceUsed += directorySize
                                    End If
                                    Await Task.Yield()
                                    Continue For
                                End If

                                ___BRDebug.Append($"Deleting Recycled item  '{mediaFolderPath}'", _DebugMode)
                                Try
                                    ' Recursive delete; a failure is reported and the loop
                                    ' continues with the next item.
                                    Directory.Delete(mediaFolderPath, True)
                                Catch ex As Exception
                                    ___BRDebug.ReportError(Nothing, String.Format(My.Resources.DatabaseResources.DeletingFolder0FromMediaRecycleFolderText, mediaFolderPath), ex, True, False)
                                End Try
                                Await Task.Yield()

                            Next
                        Catch ex As Exception
                            ___BRDebug.ReportError(Nothing, String.Format(My.Resources.DatabaseResources.CheckingFolder0ForRecycledMediaItemsThatNeedToBeDeletedText, recycleDayFolder), ex, True, False)
                        End Try

                        Try
                            ' Non-recursive delete, attempted only when no subfolders remain; if
                            ' files are still present the delete throws and is ignored, leaving
                            ' the folder.
                            If HasItems(Directory.EnumerateDirectories(recycleDayFolder)) = False Then Directory.Delete(recycleDayFolder)
                        Catch ex As Exception
                        End Try

                    Next
                Catch ex As Exception
                    ___BRDebug.ReportError(Nothing, String.Format(My.Resources.DatabaseResources.CheckingFolder0ForMediaItemsThatHaveBeenRecycledNeedToBeDeletedText, recycleFolderPath), ex, True, False)
                End Try
            End If
        Next
        If updateRecycleSpaceUsed Then
            Try
                Dim bytesPerSecond = _MyriadDatabase.DatabaseSettings.Media.PrimaryAudioFormat?.BytesPerSecond
                If bytesPerSecond.HasValue Then
                    ' Only kept items were summed, so this is the playing time still held in
                    ' recycle, e.g. 1,411,200 bytes at 176,400 bytes per second gives 8 seconds,
                    ' rounded down to a whole second.
                    Dim duration = RoundDownToSecond(TimeSpan.FromSeconds(TotalRecycleSpaceUsed / bytesPerSecond.Value))
                    _MyriadDatabase.DatabaseSettings("TotalRecycledMediaDuration", "") = duration.ToString
                End If
            Catch ex As Exception
                'ignore
            End Try
        End If

        ___BRDebug.ExitMethod2(_DebugMode, "")
        Return True
    End Function

    ''' <summary>
    ''' Total size in bytes of the files in the folder and its subfolders; 0 when it can't be read.
    ''' </summary>
    Private Function GetDirectorySizeAsync(folderPath As String) As Task(Of Long)
        ' Runs the file walk on the thread pool so large folders don't block the caller's scan
        ' loop; the sum covers every file in all nested subfolders.
        Return Task.Run(Function()
                            Try
                                Return New DirectoryInfo(folderPath).EnumerateFiles("*", SearchOption.AllDirectories).Sum(Function(f) f.Length)
                            Catch ex As Exception
                                ___BRDebug.ReportError($"reading the size of folder '{folderPath}'", ex, True, False)
                                Return 0L
                            End Try
                        End Function)
    End Function
#End Region

End Class
