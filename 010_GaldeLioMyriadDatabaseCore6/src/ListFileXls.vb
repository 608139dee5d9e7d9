' Loads an Excel workbook through OLE DB into the inherited Headers and Rows collections. The
' provider depends on the file extension, and the connection options treat the first row as column
' names and read mixed columns as text. Worksheets are listed from the connection's table schema.
' When there is more than one sheet, the user picks sheets unless silentMode is set. Every chosen
' sheet adds its headers and rows to the same collections.
Imports System.Data.OleDb
Imports System.Runtime.InteropServices
Imports System.Windows

Public Class ListFileXls
    Inherits ListFileBase

    Public Sub New(file As IO.FileInfo)
        MyBase.New(file)

    End Sub

    Public Overrides Async Function ReadAsync(silentMode As Boolean) As Task

        Dim cs As String
        ' The extension is compared in lower case, so ".XLS" also uses Jet; every other extension,
        ' such as .xlsx, uses ACE.
        If _fileInfo.Extension.ToLower = ".xls" Then
            cs = String.Format("Provider=Microsoft.Jet.OLEDB.4.0;Data Source={0};Extended Properties='Excel 8.0;IMEX=1;HDR=YES'", FileInfo.FullName)
        Else
            cs = String.Format("Provider=Microsoft.ACE.OLEDB.12.0;Data Source={0};Extended Properties='Excel 12.0 Xml;IMEX=1;HDR=YES'", FileInfo.FullName)
        End If

        ' Clearing first means that reading again replaces the earlier content instead of adding
        ' to it.
        Headers.Clear()
        Rows.Clear()

        Using con = New OleDbConnection(cs)
            Await con.OpenAsync()

            Dim dtSheets = con.GetSchema("Tables")

            ' work out which worksheets in the workbook to read
            Dim sheetNames = New List(Of String)

            ' A workbook with no tables leaves sheetNames empty, so Headers and Rows stay empty.
            If dtSheets.Rows.Count = 1 Then
                sheetNames.Add(CStr(dtSheets.Rows(0).Item("TABLE_NAME")))
            ElseIf dtSheets.Rows.Count > 1 Then
                For Each dr In dtSheets.Rows
                    Dim sheet = dr("TABLE_NAME")
                    If silentMode = False Then
                        ' Answering No skips only that sheet. If every sheet is declined, nothing
                        ' is read.
                        If MessageBox.Show(String.Format("Do you want to import from the Worksheet ""{0}"" ?", sheet), GetApplicationTitle, MessageBoxButton.YesNo, MessageBoxImage.Question) = MessageBoxResult.Yes Then
                            sheetNames.Add(CStr(sheet))
                        End If
                    Else
                        ' we are in silent mode (direcly being called from the importer instead of for user analysis) so don't ask the user for input
                        sheetNames.Add(CStr(sheet))
                    End If
                Next
            End If

            For Each sheetName In sheetNames

                Using dt = New DataTable()
                    Using cmd = New OleDbCommand(String.Format("SELECT * FROM [{0}]", sheetName), con)
                        Using aReader As OleDbDataReader = Await cmd.ExecuteReaderAsync()
                            dt.Load(aReader)
                        End Using
                    End Using

                    ' headers
                    If dt.Columns.Count = 1 Then
                        ' if there is only one column, we will assume there's no headers
                        Headers.Add(New ListFileHeader() With {
                            .Index = 0,
                            .Caption = "filename",
                            .Type = ListFileHeader.HeaderTypeEnum.Predefined})
                    Else
                        ' With more than one column, the captions are the lower-cased column names
                        ' from the header row. Headers accumulate per sheet, so two three-column
                        ' sheets give six headers whose Index values run 0 to 2 twice.
                        For i = 0 To dt.Columns.Count - 1
                            Headers.Add(New ListFileHeader() With {
                                        .Index = i,
                                        .Caption = dt.Columns(i).ColumnName.ToLower()})
                        Next
                    End If

                    For rowIndex = 0 To dt.Rows.Count - 1
                        Dim lfr = New ListFileRow() With {
                            .RowIndex = rowIndex + 1,
                            .ListFile = Me}
                        For colIndex = 0 To dt.Rows(rowIndex).ItemArray.Length - 1
                            lfr.Cells.Add(New ListFileCell() With {
                                          .ColumnIndex = colIndex,
                                          .Value = CStr(dt.Rows(rowIndex)(colIndex) & "")})
                        Next

                        Rows.Add(lfr)
                    Next
                End Using
            Next
        End Using

    End Function

End Class
