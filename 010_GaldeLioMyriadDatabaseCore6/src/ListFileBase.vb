' A list file that an import reads: a table of media to import (a CSV or tab-separated text file,
' or an Excel workbook), read into its column headers and its rows of cells.

''' <summary>
''' A list file's headers and rows; each kind of file reads itself in ReadAsync.
''' </summary>
Public MustInherit Class ListFileBase

    Public Sub New(file As IO.FileInfo)
        _FileInfo = file
    End Sub

    Protected _FileInfo As IO.FileInfo
    Public ReadOnly Property FileInfo As IO.FileInfo
        Get
            Return _FileInfo
        End Get
    End Property
    Public ReadOnly Property Headers As New List(Of ListFileHeader)
    Public ReadOnly Property Rows As New List(Of ListFileRow)

    ''' <summary>
    ''' Replaces the headers and rows with those in the file.
    ''' </summary>
    Public MustOverride Function ReadAsync(silentMode As Boolean) As Task

    ''' <summary>
    ''' Matches each column to the media item field whose names hold its caption (case ignored); a
    ''' column that no field names is left without one.
    ''' </summary>
    Public Sub AssignListFileFields(fields As List(Of MediaImportWizard.FieldDef))
        For Each header In Headers
            Dim caption As String = If(header.Caption, "").Trim.ToLowerInvariant
            header.FieldId = fields?.FirstOrDefault(Function(f) f.Names.Contains(caption))?.FieldId
        Next
    End Sub

End Class

''' <summary>
''' A column of a list file: its position and caption (lower case), and whether the caption came
''' from the file or was given for a file with no header line.
''' </summary>
Public Class ListFileHeader

    Public Enum HeaderTypeEnum
        FromFile
        Predefined
    End Enum

    Public Property Index As Integer
    Public Property Caption As String
    Public Property Type As HeaderTypeEnum = HeaderTypeEnum.FromFile
    Public Property FieldId As MediaImportWizard.MediaImportSourceSettings.MediaItemFieldId?

    Public Overrides Function ToString() As String
        Return Caption
    End Function

End Class

''' <summary>
''' A data line of a list file (numbered from 1 after the header line), with its cells and any
''' errors met reading it.
''' </summary>
Public Class ListFileRow
    Public Property ListFile As ListFileBase
    Public Property RowIndex As Integer
    Public ReadOnly Property Cells As New List(Of ListFileCell)
    Public ReadOnly Property ParseErrors As New List(Of ParseError)
End Class

Public Class ListFileCell
    Public Property ColumnIndex As Integer
    Public Property Value As String
End Class
