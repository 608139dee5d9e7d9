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
