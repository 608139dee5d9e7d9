''' <summary>
''' Builds a one-column list, under the predefined filename header, from a text file holding one
''' file path per line. A leading and a trailing double quote are stripped, relative paths are
''' resolved against the list file's own folder, and only paths to existing files become rows. Lines
''' naming missing files, or that cannot be resolved, are skipped silently, so RowIndex keeps the
''' zero-based source line number and can have gaps.
''' </summary>
Public Class ListFileTxt
    Inherits ListFileBase

#Region "Methods"

    Public Overrides Async Function ReadAsync(silentMode As Boolean) As Task

        Me.Headers.Clear()
        Me.Rows.Clear()

        Dim fn = System.IO.File.ReadAllLines(Me.FileInfo.FullName)

        Me.Headers.Add(New ListFileHeader With {.Index = 0, .Caption = "filename", .Type = ListFileHeader.HeaderTypeEnum.Predefined})

        For t = 0 To fn.Count - 1

            Dim _fn = fn(t)

            If _fn.StartsWith("""") Then
                _fn = _fn.Substring(1)
            End If

            If _fn.EndsWith("""") Then
                _fn = _fn.Substring(0, _fn.Length - 1)
            End If

            Try

                If Not System.IO.Path.IsPathRooted(_fn) Then _fn = System.IO.Path.Combine(Me.FileInfo.DirectoryName, _fn)

                If System.IO.File.Exists(_fn) Then

                    Dim lfr As New ListFileRow With {.RowIndex = t, .ListFile = Me}

                    lfr.Cells.Add(New ListFileCell With {.ColumnIndex = 0, .Value = _fn})

                    Me.Rows.Add(lfr)
                End If

            Catch ex As Exception
            End Try

        Next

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
