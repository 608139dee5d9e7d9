' Stand-in: the window that reads media metadata from another scheduler's database (Music 1,
' IxdeLin, RCS Selector v15) into the import list. The media tables of Music 1 and IxdeLin are not
' in this tree, so for those the window says so and adds nothing to the list; an RCS Selector
' database is read through RCSSelectorDatabase.
Imports System.Data.SqlClient
Imports System.Windows
Imports System.Windows.Controls

Namespace MediaImportWizard

    Public Class MediaImportSourceWindow
        Inherits Window

        Public ReadOnly Property ViewModel As MediaImporterViewModel
        Public ReadOnly Property SourceType As MediaImportWizardSourceTypeEnum
        Private ReadOnly _StatusText As New TextBlock With {.TextWrapping = TextWrapping.Wrap, .MaxWidth = 400}

        Public Sub New(viewModel As MediaImporterViewModel, sourceType As MediaImportWizardSourceTypeEnum)
            _ViewModel = viewModel
            _SourceType = sourceType
            Title = EnumDescription(sourceType)
            SizeToContent = SizeToContent.WidthAndHeight
            ResizeMode = ResizeMode.NoResize
            WindowStartupLocation = WindowStartupLocation.CenterOwner

            Dim panel As New StackPanel With {.Margin = New Thickness(12)}
            _StatusText.Text = If(sourceType = MediaImportWizardSourceTypeEnum.RcsSelectorv15Database, GaldeLio.MyriadDatabaseCore6.My.Resources.DatabaseResources.ReadingMediaEllipsisText,
                                  $"Reading {EnumDescription(sourceType)} is not available in this version, so nothing was added to the import list.")
            panel.Children.Add(_StatusText)
            ' IsCancel closes the dialog.
            panel.Children.Add(New Button With {.Content = "Close", .IsCancel = True, .IsDefault = True, .MinWidth = 80,
                                                .HorizontalAlignment = HorizontalAlignment.Right, .Margin = New Thickness(0, 12, 0, 0)})
            Content = panel
        End Sub

        ''' <summary>
        ''' An RCS Selector source: the server and database are chosen as the station attributes
        ''' window chooses them, and the songs and links read from it become the import list.
        ''' </summary>
        Private Async Sub MediaImportSourceWindow_ContentRendered(sender As Object, e As EventArgs) Handles Me.ContentRendered
            If SourceType <> MediaImportWizardSourceTypeEnum.RcsSelectorv15Database Then Return
            Dim connSettings As New SqlConnectionSettings("")
            If Not SqlConnectionSettingsWindow.Show(Me, connSettings) Then
                Close()
                Return
            End If
            Dim allDatabases As List(Of String)
            Try
                allDatabases = RCSSelectorDatabase.EnumerateDatabases(connSettings, Nothing)
            Catch ex As Exception
                _StatusText.Text = String.Format(My.Resources.DatabaseResources.ReadingRcsSelectorDatabasesOnSqlServer0Text, connSettings.ServerNameInstance) & " " & ex.Message
                Return
            End Try
            If allDatabases.Count = 0 Then
                _StatusText.Text = My.Resources.DatabaseResources.ThereAreNoRcsSelectorDatabasesOnThisSqlServerText
                Return
            End If
            ' A single database is used without asking.
            Dim databaseName As String = allDatabases.First
            If allDatabases.Count > 1 Then
                Dim ssp As New GaldeLio.MyriadMediaEngineCore6.UI.SelectItemWindow.SelectItemParams With {.DialogTitle = "Select RCS Selector database", .DisplayKey = True}
                Dim ssWin As New GaldeLio.MyriadMediaEngineCore6.UI.SelectItemWindow(allDatabases.ToDictionary(Function(d) d, Function(d) CObj(d))) With {.Owner = Me, .Parameters = ssp}
                If Not ssWin.ShowDialog Then
                    Close()
                    Return
                End If
                databaseName = ssp.SelectedItem
            End If

            Dim connString = New SqlConnectionStringBuilder(connSettings.ConnectionString) With {.InitialCatalog = databaseName}.ToString
            Dim rcsDatabase As New RCSSelectorDatabase(connString, ViewModel.Importer.MyriadDatabase)
            Dim readResult = Await rcsDatabase.ReadMediaImportItemsAsync(True, True)
            If readResult.Result Is Nothing Then
                _StatusText.Text = If(readResult.FailOrExceptionMessage > "", readResult.FailOrExceptionMessage, "The database holds no songs or links, so nothing was added to the import list.")
            Else
                ViewModel.Importer.SetItems(readResult.Result)
                _StatusText.Text = $"{readResult.Result.Count} items were read from {databaseName} into the import list."
            End If
        End Sub

    End Class

End Namespace
