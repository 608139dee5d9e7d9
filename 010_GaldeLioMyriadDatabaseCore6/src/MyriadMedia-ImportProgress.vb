Imports System.ComponentModel
Imports GaldeLio.Common6
Imports GaldeLio.Multimedia6

Partial Public Class MyriadMedia

    Partial Public Class ImportMediaFileParams

        ' The audio copier's scan, copy ("ideal audio") and extro-scan events move the matching
        ' progress item: 0 at the start, the copier's percentage while it runs, 100 at the end.

        Public Sub ScanFileStartEventHandler(sender As Object, e As CancelEventArgs)
            If ScanFileProgress IsNot Nothing Then ScanFileProgress.Progress = 0
        End Sub
        Public Sub ScanFileProgressEventHandler(sender As Object, e As CopyAudioFileBase.ProgressCancelEventArgs)
            If ScanFileProgress IsNot Nothing Then ScanFileProgress.Progress = e.ProgressPercentage
        End Sub
        Public Sub ScanFileEndEventHandler(sender As Object, e As EventArgs)
            If ScanFileProgress IsNot Nothing Then ScanFileProgress.Progress = 100
        End Sub

        Public Sub IdealAudioStartEventHandler(sender As Object, e As CancelEventArgs)
            If ImportFileProgress IsNot Nothing Then ImportFileProgress.Progress = 0
        End Sub
        Public Sub IdealAudioProgressEventHandler(sender As Object, e As CopyAudioFileBase.ProgressCancelEventArgs)
            If ImportFileProgress IsNot Nothing Then ImportFileProgress.Progress = e.ProgressPercentage
        End Sub
        Public Sub IdealAudioEndEventHandler(sender As Object, e As EventArgs)
            If ImportFileProgress IsNot Nothing Then ImportFileProgress.Progress = 100
        End Sub

        Public Sub extroScanFileStartEventHandler(sender As Object, e As CancelEventArgs)
            If PostImportActionsProgress IsNot Nothing Then PostImportActionsProgress.Progress = 0
        End Sub
        Public Sub extroScanFileProgressEventHandler(sender As Object, e As CopyAudioFileBase.ProgressCancelEventArgs)
            If PostImportActionsProgress IsNot Nothing Then PostImportActionsProgress.Progress = e.ProgressPercentage
        End Sub
        Public Sub extroScanFileEndEventHandler(sender As Object, e As EventArgs)
            If PostImportActionsProgress IsNot Nothing Then PostImportActionsProgress.Progress = 100
        End Sub

    End Class

End Class
