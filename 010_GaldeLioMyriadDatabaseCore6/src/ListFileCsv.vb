''' <summary>
''' Loads a comma- or tab-delimited list file into the inherited Headers and Rows collections. The
''' first record supplies lowercased column captions, or a single predefined filename column when it
''' has just one field, and every later record becomes a row of string cells. A line that fails to
''' parse still becomes a row, carrying a ParseError instead of cells, so row numbers stay
''' continuous. The work is synchronous and only awaits a completed task at the end.
''' </summary>
Public Class ListFileCsv
    Inherits ListFileBase

#Region "Methods"

    Public Overrides Async Function ReadAsync(silentMode As Boolean) As Task

        Me.Headers.Clear()
        Me.Rows.Clear()

        Using stream = New IO.FileStream(Me.FileInfo.FullName, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
            Using parser As New FileIO.TextFieldParser(stream)
                ' Only a .csv extension, in any case, splits on commas; every other extension
                ' splits on tabs.
                parser.SetDelimiters(If(Me.FileInfo.Extension.ToLower = ".csv", ",", vbTab))

                Dim fields = parser.ReadFields()
                ' An empty file leaves Headers and Rows empty.
                If fields Is Nothing OrElse fields.Count = 0 Then Exit Function

                ' Appending an empty string turns a null field into an empty string before
                ' lowercasing, so captions are never null.
                fields = fields.Select(Function(p) (p & "").ToLower).ToArray()

                If fields.Count = 1 Then
                    Me.Headers.Add(New ListFileHeader With {.Index = 0, .Caption = "filename", .Type = ListFileHeader.HeaderTypeEnum.Predefined})
                Else
                    For t = 0 To fields.Count - 1
                        Me.Headers.Add(New ListFileHeader() With {.Index = t, .Caption = fields(t)})
                    Next

                End If

                Dim data As String()
                Dim row As Integer = 0

                While Not parser.EndOfData
                    ' Row numbers start at 1 for the first record after the header line and count
                    ' malformed lines too.
                    row += 1

                    Dim lfr As New ListFileRow With {.ListFile = Me, .RowIndex = row}

                    Try

                        'Process each field
                        data = parser.ReadFields()

                        ' Cells follow the fields of each line, so a row can hold more or fewer
                        ' cells than there are headers.
                        For t = 0 To data.Length - 1
                            lfr.Cells.Add(New ListFileCell With {.ColumnIndex = t, .Value = data(t)})
                        Next 't

                    Catch ex As FileIO.MalformedLineException
                        lfr.ParseErrors.Add(New ParseError(Me.FileInfo.FullName, row, Nothing, $"Line {row} is malformed"))
                    Catch exx As Exception
                        lfr.ParseErrors.Add(New ParseError(Me.FileInfo.FullName, row, Nothing, $"Error parsing line {row}: {exx.Message}"))
                    End Try

                    Me.Rows.Add(lfr)
                End While
            End Using
        End Using

        'Use await for now as its clean, but dont actually do anything async
        Await Task.CompletedTask

    End Function

#End Region

#Region "Constructors"

    Public Sub New(file As IO.FileInfo)
        MyBase.New(file)
    End Sub

#End Region

End Class
