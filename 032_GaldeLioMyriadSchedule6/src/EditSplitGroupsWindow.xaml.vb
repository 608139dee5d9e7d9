Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI.Splits

''' <summary>
''' Edits the titles of the twenty split group ranges held in the database settings.
''' </summary>
Partial Public Class EditSplitGroupsWindow
    Inherits Window

    Private ReadOnly _MyriadDatabase As MyriadDatabase

    Public Property ViewModel As EditSplitGroupsViewModel

    Public Sub New(database As MyriadDatabase)
        InitializeComponent()
        _MyriadDatabase = database
    End Sub

    ''' <summary>
    ''' Reads the saved ranges; ranges never saved get their default titles.
    ''' </summary>
    Public Async Function LoadDetailsAsync() As Task
        Dim ranges = Await Task.Run(Function() _MyriadDatabase.ReadSplitGroupRanges())
        ViewModel = New EditSplitGroupsViewModel(ranges)
        DataContext = ViewModel
    End Function

    Private Sub BT_Ok_Click(sender As Object, e As RoutedEventArgs)
        If ViewModel IsNot Nothing Then
            RangesGrid.CommitEdit(DataGridEditingUnit.Row, True)
            _MyriadDatabase.WriteSplitGroupRanges((From r In ViewModel.AllGroupRanges Select r.RangeInformation).ToList)
        End If
        Close()
    End Sub

    Private Sub BT_Cancel_Click(sender As Object, e As RoutedEventArgs)
        Close()
    End Sub

End Class
