' A file that an import source has found: where it is at the source, where it was downloaded to,
' and the files that go with it (a cue sheet, other parts of the same item).
Namespace ImporterGroups

    Partial Public Class ImporterGroup

        Public Class FileInformation
            Public Property AbsoluteOriginalPath As String
            Public Property Name As String
            Public Property LocalPath As String
            Public Property LastModified As Date
            Public Property Size As Long
            Public Property SourceFileNotes As String
            Public Property CueFileAbsoluteOriginalPath As String
            Public Property PostImportDone As Boolean

            ''' <summary>
            ''' Further files imported with this one; made only when a source adds one.
            ''' </summary>
            Public ReadOnly Property AdditionalFiles As New Lazy(Of List(Of FileInformation))

            Public ReadOnly Property CueFileName As String
                Get
                    If String.IsNullOrWhiteSpace(CueFileAbsoluteOriginalPath) Then Return Nothing
                    Return IO.Path.GetFileName(CueFileAbsoluteOriginalPath)
                End Get
            End Property

            Public Overrides Function ToString() As String
                Return AbsoluteOriginalPath
            End Function
        End Class

    End Class

End Namespace
