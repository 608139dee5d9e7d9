' Loads the first worksheet of a spreadsheet opened through ExcelDataReader into Headers and Rows.
' The first sheet row gives the lowercased column captions, and each later row becomes a
' ListFileRow whose cells hold every value as text. Despite the async signature the whole read
' runs synchronously.
Imports System.Threading.Tasks

Public Class ListFileExcelDR
    Inherits ListFileBase

#Region "Methods"

    Public Overrides Async Function ReadAsync(silentMode As Boolean) As Task

        'Use await for now as its clean, but dont actually do anything async
        Await Task.CompletedTask

        Me.Headers.Clear()
        Me.Rows.Clear()

        'Process the spreadsheet
        Using stream = Me.FileInfo.OpenRead()

            Using reader As ExcelDataReader.IExcelDataReader = ExcelDataReader.ExcelReaderFactory.CreateReader(stream)

                ' UseHeaderRow makes the data table take its column names from the first sheet
                ' row, so that row is not returned as data.
                Using ds = reader.AsDataSet(New ExcelDataReader.ExcelDataSetConfiguration With {.ConfigureDataTable = Function(_reader) New ExcelDataReader.ExcelDataTableConfiguration() With {.UseHeaderRow = True}})

                    ' Only the first sheet is read; any further sheets are ignored.
                    Dim ws = ds.Tables(0)

                    If ws Is Nothing Then Exit Function
                    Using dr = ws.CreateDataReader()

                        For t = 0 To dr.FieldCount - 1
                            Me.Headers.Add(New ListFileHeader With {.Index = t, .Caption = dr.GetName(t).ToLower})
                        Next

                        Dim rowIndex As Integer = 0
                        While dr.Read()

                            ' RowIndex is 1-based, so the first data row under the header gets 1.
                            Dim lfr As New ListFileRow With {.RowIndex = rowIndex + 1, .ListFile = Me}

                            For t = 0 To dr.FieldCount - 1
                                ' Appending an empty string turns each value, including an empty
                                ' cell, into a string.
                                lfr.Cells.Add(New ListFileCell With {.ColumnIndex = t, .Value = (dr.GetValue(t) & "")})
                            Next

                            Me.Rows.Add(lfr)

                            rowIndex += 1

                        End While

                    End Using

                    ws.Dispose()

                End Using

            End Using

        End Using

    End Function

#End Region

#Region "Constructors"

    Public Sub New(file As IO.FileInfo)
        MyBase.New(file)
    End Sub

#End Region

End Class
