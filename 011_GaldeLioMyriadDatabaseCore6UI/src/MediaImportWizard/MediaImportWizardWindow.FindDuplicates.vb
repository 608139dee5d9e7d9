' Scans the database for media that may duplicate the items about to be imported. FindDuplicates
' builds test items from import items that carry both a forced title and a forced artist,
' optionally rewriting round brackets as angle brackets, then awaits FindDuplicatesAsync. That
' method runs DuplicateMediaFinder and stores its results in Duplicates, sorted by duplicate count
' and then title. It shows a message box when nothing could be checked or nothing was found, and
' records timing and count metrics. Both methods raise IsScanningForDuplicates while they run and
' lower it on exit.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Dialogs
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.HardCoreClient6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI.My.Resources
Imports GaldeLio.MyriadMediaEngineCore6.AudioAnalysis

Namespace MediaImportWizard
Partial Public Class MediaImportWizardWindow
    Inherits System.Windows.Window
    Implements INotifyPropertyChanged


    Private Class WizardNavigationArgs
        Public Property DestinationPage As MediaImportWizardPageEnum
        Public Property Cancel As Boolean
        Public Property IsForward As Boolean
    End Class

    Private Async Sub FindDuplicates()
        Me.IsScanningForDuplicates = True
        Using _WaitCursor As New WaitCursor(Me)
            Me.IsBusy = True

            ' The search covers media ids from 1 up to the importer's MaxMediaId.
            Dim _OptionParams As New DuplicateMediaFinder.FindDuplicateMediaParams With {
                .AllowRemove = True,
                .StartId = 1,
                .EndId = Me.ViewModel.Importer.MaxMediaId
            }

            For Each _Item In Me.ViewModel.ImportItems
                ' Items lacking either a forced title or a forced artist are skipped, so if none
                ' qualify TestItems stays empty.
                If Not String.IsNullOrWhiteSpace(_Item.SourceSettings.ForceFirstArtistName) AndAlso _
                   Not String.IsNullOrWhiteSpace(_Item.SourceSettings.ForceItemTitle) Then

                    Dim _TestItem As New DuplicateMediaFinder.FindDuplicateTestItem With {
                        .Filename = _Item.MediaFile,
                        .Title = _Item.SourceSettings.ForceItemTitle,
                        .Artist = _Item.SourceSettings.ForceFirstArtistName
                    }

                    ' For example, the title "Song (Live)" becomes "Song <Live>" when
                    ' SanitiseTitleArtistChevrons is set.
                    If Me.ViewModel.Importer.SanitiseTitleArtistChevrons Then
                        If Not String.IsNullOrWhiteSpace(_TestItem.Title) Then
                            _TestItem.Title = _TestItem.Title.Replace("(", "<"). _
                                                              Replace(")", ">")
                        End If

                        If Not String.IsNullOrWhiteSpace(_TestItem.Artist) Then
                            _TestItem.Artist = _TestItem.Artist.Replace("(", "<"). _
                                                                Replace(")", ">")
                        End If
                    End If

                    _TestItem.Duration = _Item.Duration
                    ' Tag keeps the source import item so that each test item can be traced back
                    ' to it.
                    _TestItem.Tag = _Item
                    _OptionParams.TestItems.Add(_TestItem)
                End If
            Next

            ' IsBusy is reset only after the awaited search has finished, and the wait cursor is
            ' released at End Using.
            Await Me.FindDuplicatesAsync(_OptionParams)
            Me.IsBusy = False
        End Using
        Me.IsScanningForDuplicates = False
    End Sub

    Public Async Function FindDuplicatesAsync(params As DuplicateMediaFinder.FindDuplicateMediaParams) As Task
        Me.IsScanningForDuplicates = True
        ' Earlier results are cleared first, so a scan that throws leaves Duplicates empty.
        Me.Duplicates.Clear()
        Dim _NoMatchingItemsMessage As String = Nothing
        Dim sw = Stopwatch.StartNew()
        Try
            Using _WaitCursor As New WaitCursor(Me)
                Dim _Duplicates = Await New DuplicateMediaFinder(Me.MyriadDatabase, params). _
                                        FindDuplicatesAsync
                ' A result of Nothing means no test item could be checked, which is distinct from
                ' an empty list meaning no duplicates were found.
                If _Duplicates Is Nothing Then
                    _NoMatchingItemsMessage = DatabaseResources.ThereAreNoItemsWithTitleArtistThatCanBeCheckedForDuplicatesText
                Else
                    ' For example, results with counts 3, 1 and 3 and titles B, A and A are
                    ' ordered (3,A), (3,B), (1,A).
                    Me.Duplicates = New ObservableCollection(Of DuplicateMediaResult) _
                                             (_Duplicates.OrderByDescending(Function(d) d.DuplicateCount).
                                             ThenBy(Function(d) d.Title).ToList)
                    ' DuplicatesVisible is only ever switched on here, so a panel already shown
                    ' stays visible.
                    If Not Me.DuplicatesVisible Then
                        Me.DuplicatesVisible = _Duplicates.Any
                    End If

                    If Not _Duplicates.Any Then _NoMatchingItemsMessage = DatabaseResources.NoDuplicatesFoundText
                End If
            End Using
        Catch _Exception As Exception
            Me.IsScanningForDuplicates = False
            ' After an exception the message is still Nothing, so only the error report is shown.
            ___BRDebug.ReportError(DatabaseResources.SearchingForDuplicateMediaErrorText,
                                   _Exception, False)
        Finally
            Me.IsScanningForDuplicates = False
            ' Because Finally runs after the Using block, the message box appears once the wait
            ' cursor has been released.
            If _NoMatchingItemsMessage IsNot Nothing Then
                MessageBox.Show(_NoMatchingItemsMessage, GetApplicationTitle(),
                                MessageBoxButton.OK, MessageBoxImage.Information)
            End If

            sw.Stop()
            ' duplicateCount is -1 only when Duplicates is Nothing, and otherwise it is the number
            ' of results, including 0.
            Me._WindowMetrics.TrackEvent("FindDuplicates", Nothing,
                                         New Dictionary(Of String, Double) From
                                         {
                                             {"findDuplicatesDuration", sw.ElapsedMilliseconds},
                                             {"duplicateCount", If(Me.Duplicates Is Nothing, -1, Me.Duplicates.Count)}
                                         })
        End Try
    End Function

End Class
End Namespace
