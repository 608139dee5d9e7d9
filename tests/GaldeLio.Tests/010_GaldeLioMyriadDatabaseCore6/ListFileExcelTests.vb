Imports System.IO
Imports System.IO.Compression
Imports GaldeLio.MyriadDatabaseCore6
Imports Xunit

Namespace MyriadDatabaseCore6

    ''' <summary>
    ''' A media list for the import wizard read from a spreadsheet, and a delimited list with a bad line.
    ''' </summary>
    Public Class ListFileExcelTests
        Implements IDisposable

        Private ReadOnly _Folder As String = Path.Combine(Path.GetTempPath, "listxlsx-" & Guid.NewGuid.ToString("N"))

        Public Sub New()
            Directory.CreateDirectory(_Folder)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Directory.Delete(_Folder, True)
        End Sub

        ''' <summary>
        ''' Writes a one-sheet workbook whose cells are inline strings.
        ''' </summary>
        Private Function WriteWorkbook(ParamArray rows()() As String) As FileInfo
            Dim fileName = Path.Combine(_Folder, "media.xlsx")
            Using zip = ZipFile.Open(fileName, ZipArchiveMode.Create)
                Dim add = Sub(name As String, xml As String)
                              Using writer As New StreamWriter(zip.CreateEntry(name).Open())
                                  writer.Write("<?xml version=""1.0"" encoding=""UTF-8""?>" & xml)
                              End Using
                          End Sub
                add("[Content_Types].xml", "<Types xmlns=""http://schemas.openxmlformats.org/package/2006/content-types""><Default Extension=""rels"" ContentType=""application/vnd.openxmlformats-package.relationships+xml""/><Default Extension=""xml"" ContentType=""application/xml""/><Override PartName=""/xl/workbook.xml"" ContentType=""application/vnd.openxmlformats-officedocument.spreadsheetml.sheet.main+xml""/><Override PartName=""/xl/worksheets/sheet1.xml"" ContentType=""application/vnd.openxmlformats-officedocument.spreadsheetml.worksheet+xml""/></Types>")
                add("_rels/.rels", "<Relationships xmlns=""http://schemas.openxmlformats.org/package/2006/relationships""><Relationship Id=""rId1"" Type=""http://schemas.openxmlformats.org/officeDocument/2006/relationships/officeDocument"" Target=""xl/workbook.xml""/></Relationships>")
                add("xl/workbook.xml", "<workbook xmlns=""http://schemas.openxmlformats.org/spreadsheetml/2006/main"" xmlns:r=""http://schemas.openxmlformats.org/officeDocument/2006/relationships""><sheets><sheet name=""Sheet1"" sheetId=""1"" r:id=""rId1""/></sheets></workbook>")
                add("xl/_rels/workbook.xml.rels", "<Relationships xmlns=""http://schemas.openxmlformats.org/package/2006/relationships""><Relationship Id=""rId1"" Type=""http://schemas.openxmlformats.org/officeDocument/2006/relationships/worksheet"" Target=""worksheets/sheet1.xml""/></Relationships>")
                Dim sheetRows = rows.Select(Function(cells, r) $"<row r=""{r + 1}"">" &
                                    String.Concat(cells.Select(Function(c, i) $"<c r=""{ChrW(65 + i)}{r + 1}"" t=""inlineStr""><is><t>{c}</t></is></c>")) & "</row>")
                add("xl/worksheets/sheet1.xml", "<worksheet xmlns=""http://schemas.openxmlformats.org/spreadsheetml/2006/main""><sheetData>" & String.Concat(sheetRows) & "</sheetData></worksheet>")
            End Using
            Return New FileInfo(fileName)
        End Function

        <Fact>
        Public Async Function SpreadsheetGivesLowerCaseHeadersFromItsFirstRowAndNumberedRows() As Task
            Dim list As New ListFileExcelDR(WriteWorkbook({"Filename", "Title"}, {"a.mp3", "First"}, {"b.mp3", "Second"}))
            Await list.ReadAsync(True)

            Assert.Equal({"filename", "title"}, list.Headers.Select(Function(h) h.Caption))
            Assert.Equal({1, 2}, list.Rows.Select(Function(r) r.RowIndex))
            Assert.Equal({"b.mp3", "Second"}, list.Rows(1).Cells.Select(Function(c) c.Value))
        End Function

        <Fact>
        Public Async Function MalformedCsvLineIsKeptAsARowWithItsError() As Task
            Dim fileName = Path.Combine(_Folder, "media.csv")
            File.WriteAllLines(fileName, {"filename,title", "a.mp3,""quoted""x", "b.mp3,Fine"})
            Dim list As New ListFileCsv(New FileInfo(fileName))
            Await list.ReadAsync(True)

            Assert.Equal({1, 2}, list.Rows.Select(Function(r) r.RowIndex))
            Assert.Empty(list.Rows(0).Cells)
            Assert.Equal("Line 1 is malformed", Assert.Single(list.Rows(0).ParseErrors).Description)
            Assert.Equal({"b.mp3", "Fine"}, list.Rows(1).Cells.Select(Function(c) c.Value))
        End Function

    End Class

End Namespace
