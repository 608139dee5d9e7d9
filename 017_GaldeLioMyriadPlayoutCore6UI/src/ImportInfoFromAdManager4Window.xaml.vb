' Stand-in: the import of media information from an Advert Manager v4/SE database, whose tables
' are not in this tree; the window takes its options and the database, then says it can't be read.
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI

''' <summary>
''' Asks which information of the selected adverts to import from an Advert Manager v4/SE
''' database, and which database. No part of the program reads that database's tables yet, so
''' the import itself stops there.
''' </summary>
Public Class ImportInfoFromAdManager4Window

    Private ReadOnly _MediaIds As List(Of Integer)
    Private ReadOnly _MyriadDatabase As MyriadDatabase
    Private ReadOnly _StationId As Integer
    Private ReadOnly _Params As New ImportFromAdManager4Params

    Public Sub New(items As List(Of MediaItemViewModel), myriadDatabase As MyriadDatabase, stationId As Integer)
        InitializeComponent()
        _MediaIds = items.Select(Function(x) x.MediaId).ToList()
        _MyriadDatabase = myriadDatabase
        _StationId = stationId
    End Sub

    Public Function InitialiseAsync() As Task
        DataContext = _Params
        Return Task.CompletedTask
    End Function

    Private Sub ImportButton_Click(sender As Object, e As RoutedEventArgs) Handles ImportButton.Click
        If Not _Params.HasAnyImportOptions Then Exit Sub
        Dim sourceName = SelectDatabaseWindow.Show(Me, _MyriadDatabase.FileLocations.SqlConnectionSettings.ConnectionString,
                                                   DatabaseDescription.DatabaseTypeEnum.Adverts, Title, New SelectDatabaseParams With {.AllowEditing = False})
        If String.IsNullOrWhiteSpace(sourceName) Then Exit Sub
        ReportError(Title, New NotSupportedException($"Reading the adverts of an Advert Manager v4/SE database ('{sourceName}') for {_MediaIds.Count} items of station {_StationId}."), False)
    End Sub

End Class
