Imports System.ComponentModel
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.My.Resources
Imports Microsoft.Win32

Namespace ImporterGroups

    Partial Public Class ImporterGroup
        Implements IProgress(Of FluentFTP.FtpProgress)
        Implements IProgress(Of Single)
        Implements IDisposable
        Implements INotifyPropertyChanged

#Region "Async methods"

        Private Async Sub ExecuteCheckNowAsync()

            ' The countdown stays stopped while the check runs. It restarts only after the new
            ' duration is set.
            Me._Counter?.Stop()

            Try
                Await Task.Run(AddressOf Me.CheckNowAsync)
            Catch ex As Exception
                Me.AddToLog(String.Format(GeneralResources.ErrorDetectedWhileCheckingFilesColon0Text, (If(ex.InnerException?.Message, ex.Message))))
            End Try

            ' Externally supplied progress belongs to the caller and is left in place.
            If Not Me._UsingExternalProgress Then
                Me.Progress = Nothing
            End If

            Me.CheckingInProgress = False
            Me.LastCheckedDateUtc = DateTime.UtcNow
            Me._MyriadDatabase?.ImporterGroupStorage?.WriteImporterLastCheckedAsync(Me.Reference, Me.LastCheckedDateUtc, True)
            Me.SetCountdownDuration()
            Me._Counter?.Start()

        End Sub

        ''' <summary> Checks for new files to import.</summary>
        ''' <returns>Indication of whether to proceed with Importing.</returns>
        Public Async Function CheckForNewFilesToImportAsync() As Task(Of Boolean)

            ' This returns before CheckingInProgress is set, so there is nothing to clear.
            If Settings Is Nothing Then
                Return False
            End If

            Me.CheckingInProgress = True
            Me.TimeToNextCheck = GeneralResources.NowText
            If Me._UsingExternalProgress AndAlso Me.Progress IsNot Nothing Then
                Me.Progress.MultiLineCaption = GeneralResources.WorkingEllipsisText
                Common6.DispatchService.Invoke(AddressOf Me.CheckForNewFilesAfterLicenseCheck)
            Else
                Me.Progress = New Common6.ProgressClass With {.MultiLineCaption = GeneralResources.WorkingEllipsisText}
            End If

            ' Reset before the source starts, so that WaitOne below waits for a signal raised
            ' during this check and not one left over from an earlier check.
            Me._processedEvent.Reset()

            'Start importers, will hang as we wait for importers to finish before clearing the progress bar
            'This is the main logic hanging point

            Try

                'Check if MyriadPlayoutStorage drive has available space first
                If Me._NextMediaStorageSpaceCheckUtc Is Nothing OrElse DateTime.UtcNow > Me._NextMediaStorageSpaceCheckUtc.Value Then
                    'No need to check again for another 30 minutes 
                    Me._NextMediaStorageSpaceCheckUtc = DateTime.UtcNow.AddMinutes(30)
                    ' Storage is checked at most once every 30 minutes, because the next check
                    ' time is set before the await, even if the call throws.
                    Dim spaceAvailable As Boolean = Await Me._MyriadDatabase.Media.CheckHasAvailableMediaStorageAsync()
                    If spaceAvailable = False Then
                        ' The flag makes the out-of-space message appear only once per outage, and
                        ' the resumed message only once after it ends.
                        If Me._HasFlaggedNoMediaStorageAvailable = False Then
                            Me._HasFlaggedNoMediaStorageAvailable = True
                            Me.AddToLog(My.Resources.ImporterGroupResources.NoMoreStorageSpaceAvailableSoImporterHasBeenStoppedText)
                        End If
                        'Do not proceed with Importing
                        Return False
                    Else
                        If Me._HasFlaggedNoMediaStorageAvailable = True Then
                            Me.AddToLog(My.Resources.ImporterGroupResources.StorageSpaceNowAvailableSoImporterHasResumedText)
                            Me._HasFlaggedNoMediaStorageAvailable = False
                        End If
                    End If
                ElseIf Me._HasFlaggedNoMediaStorageAvailable Then
                    'Storage was last found full, so do not proceed with Importing until the next check
                    Return False
                End If

                Await Me._Source.BeginSourceCheckAsync()
                Await Me._Source.GetNewFilesAsync()

                'Wait for our new files have finished importing before clearing our Progress bar, cleaning up temporary files and locking the database.
                Me._processedEvent.WaitOne()

                ' A cleanup failure is only logged. The files were already imported, so the method
                ' still returns True.
                Try
                    Await Me._Source.EndSourceCheckAsync()
                Catch ex As Exception
                    Me.AddToLog(String.Format(GeneralResources.ErrorDetectedWhileCleaningUpAfterCheckingFilesColon0Text, (If(ex.InnerException?.Message, ex.Message))))
                End Try

                Return True

            Catch ex As Exception

                'Display without referencing BRError
                Me.AddToLog(String.Format(GeneralResources.ErrorDetectedWhileCheckingFilesColon0Text, (If(ex.InnerException?.Message, ex.Message))))
                Return False

            Finally

                ' This runs on every return from inside the Try, including the out-of-space
                ' return.
                Me.CheckingInProgress = False

            End Try

        End Function

#End Region

    End Class
End Namespace
