Imports System.IO
Imports GaldeLio.MyriadDatabaseCore6
Imports Xunit

Namespace MyriadDatabaseCore6

    ''' <summary>
    ''' A media list for the import wizard read from a CSV, tab-separated or plain text file.
    ''' </summary>
    Public Class ListFileTests
        Implements IDisposable

        Private ReadOnly _Folder As String = Path.Combine(Path.GetTempPath, "listfiles-" & Guid.NewGuid.ToString("N"))

        Public Sub New()
            Directory.CreateDirectory(_Folder)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Directory.Delete(_Folder, True)
        End Sub

        Private Function WriteFile(name As String, ParamArray lines() As String) As FileInfo
            Dim fileName As String = Path.Combine(_Folder, name)
            File.WriteAllLines(fileName, lines)
            Return New FileInfo(fileName)
        End Function

        <Fact>
        Public Async Function CsvFileGivesLowerCaseHeadersAndNumberedRows() As Task
            Dim list As New ListFileCsv(WriteFile("media.csv", "Filename,Title,MediaId", "a.mp3,First,101", "b.mp3,""Second, part two"",102"))
            Await list.ReadAsync(True)

            Assert.Equal({"filename", "title", "mediaid"}, list.Headers.Select(Function(h) h.Caption))
            Assert.Equal(2, list.Rows.Count)
            Assert.Equal({1, 2}, list.Rows.Select(Function(r) r.RowIndex))
            Assert.Equal("Second, part two", list.Rows(1).Cells(1).Value)
            Assert.Same(list, list.Rows(0).ListFile)
        End Function

        <Fact>
        Public Async Function SingleColumnIsAListOfFileNamesAndItsFirstLineIsUsedUp() As Task
            Dim list As New ListFileCsv(WriteFile("names.csv", "a.mp3", "b.mp3", "c.mp3"))
            Await list.ReadAsync(True)

            Dim header = Assert.Single(list.Headers)
            Assert.Equal("filename", header.Caption)
            Assert.Equal(ListFileHeader.HeaderTypeEnum.Predefined, header.Type)
            Assert.Equal({"b.mp3", "c.mp3"}, list.Rows.Select(Function(r) r.Cells(0).Value))
        End Function

        <Fact>
        Public Async Function OtherExtensionsAreTabSeparated() As Task
            Dim list As New ListFileCsv(WriteFile("media.tsv", "filename" & vbTab & "title", "a,b.mp3" & vbTab & "One, two"))
            Await list.ReadAsync(True)

            Assert.Equal(2, list.Headers.Count)
            Assert.Equal({"a,b.mp3", "One, two"}, list.Rows(0).Cells.Select(Function(c) c.Value))
        End Function

        <Fact>
        Public Async Function EmptyCsvFileHasNoHeadersOrRows() As Task
            Dim list As New ListFileCsv(WriteFile("empty.csv"))
            Await list.ReadAsync(True)

            Assert.Empty(list.Headers)
            Assert.Empty(list.Rows)
        End Function

        <Fact>
        Public Async Function TextListKeepsOnlyFilesThatExistResolvedBesideTheList() As Task
            File.WriteAllText(Path.Combine(_Folder, "present.mp3"), "")
            Dim list As New ListFileTxt(WriteFile("list.txt", """present.mp3""", "missing.mp3"))
            Await list.ReadAsync(True)

            Dim row = Assert.Single(list.Rows)
            Assert.Equal(Path.Combine(_Folder, "present.mp3"), row.Cells(0).Value)
            Assert.Equal(0, row.RowIndex)
            Assert.Equal(ListFileHeader.HeaderTypeEnum.Predefined, Assert.Single(list.Headers).Type)
        End Function

    End Class

End Namespace
