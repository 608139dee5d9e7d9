Imports GaldeLio.MyriadDatabaseCore6

''' <summary>
''' Shows how many media items the library holds, and their durations, in all and by item type.
''' </summary>
Partial Public Class MediaStatisticsWindow
    Inherits Window

    Private ReadOnly _MyriadDatabase As MyriadDatabase

    Public Sub New(database As MyriadDatabase, station As StationInfoViewModel, currentUser As MyriadUser)
        InitializeComponent()
        _MyriadDatabase = database
        If station?.Model IsNot Nothing Then Title &= $" - {station.Model}"
    End Sub

    Protected Overrides Async Sub OnContentRendered(e As EventArgs)
        MyBase.OnContentRendered(e)
        Dim statistics = Await _MyriadDatabase.Media.ReadMediaStatisticsAsync(True)
        If statistics.Result IsNot Nothing Then
            DataContext = statistics.Result
        Else
            StatusTextBlock.Text = If(statistics.FailMessage, statistics.ExceptionMessage)
        End If
    End Sub

End Class
