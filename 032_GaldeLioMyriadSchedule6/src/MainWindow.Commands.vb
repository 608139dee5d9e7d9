Imports GaldeLio.Directory6.UI
Imports GaldeLio.MyriadDatabaseCore6.MediaImportWizard
Imports GaldeLio.MyriadDatabaseCore6.UI.MediaImportWizard
Imports GaldeLio.MyriadPlayoutCore6.UI

''' <summary>
''' What the main window's station, account and media commands open.
''' </summary>
Partial Class MainWindow

    Private Async Sub CloseStationAsync(station As ActiveStationInfo)
        If station Is Nothing Then Return
        Await My.Application.CloseStationAsync(station, Application.CloseStationReasonEnum.UserRequest, False)
    End Sub

    Private Async Sub ManageMyAccountAsync()
        Await DirectoryUIMethods.ShowManageMyAccountAsync(DirectoryDatabase, Me)
    End Sub

    ''' <summary>
    ''' The importer for the wizards, on this window's station (Nothing for all stations).
    ''' </summary>
    Private Function NewMediaImporter(updateExistingMediaMode As Boolean) As MediaImporter
        Return New MediaImporter(MyriadDatabase, Application.ProfileName, ActiveStation?.StationInfo, CurrentUser, updateExistingMediaMode)
    End Function

    Friend Sub OpenImportWizard()
        If Not CanOpenImportWizard() Then Return
        Dim w As New MediaImportWizardWindow(NewMediaImporter(False), Nothing, My.Application.MediaEngine, True) With {.Owner = Me}
        w.Show()
    End Sub

    Private Sub OpenUpdateMediaMetadataWizard()
        Dim w As New UpdateMediaInfoWizardWindow(NewMediaImporter(True), My.Application.MediaEngine, True) With {.Owner = Me}
        w.Show()
    End Sub

    Private Sub DisplayManageMediaInfoAsync()
        Dim w As New ManageMediaInfoWindow With {.Owner = Me, .MyriadDatabase = MyriadDatabase, .CurrentUser = CurrentUser, .SharedSettings = My.Application.SharedSettings, .AppCallback = My.Application}
        w.Show()
        w.StartTile()
    End Sub

End Class
