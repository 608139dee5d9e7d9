' Stand-in: the reader of a Music 1 scheduler database (.m1 file, another program's OleDb
' database). Its table layout is not in this tree, so every read refuses with the message the
' callers already show for a file that can't be read; the callers' import paths run up to it.
Imports System.Windows.Media

Public Class Music1Database

    Public Class M1Attribute
        Public Property AttributeType As AttributeTypeInfo.AttributesTypeEnum
        Public Property Index As Integer
        Public Property Value As String
        Public Property BackColor As Color?
    End Class

    Public Property OriginalDatabaseFile As String

    Public Sub New(copyFirst As Boolean)
    End Sub

    Public Function ReadCategoriesAsync(progress As ProgressClass) As Task(Of List(Of StationAttribute))
        Return Task.FromException(Of List(Of StationAttribute))(CannotReadException())
    End Function

    Public Function ReadAttributesAsync() As Task(Of List(Of M1Attribute))
        Return Task.FromException(Of List(Of M1Attribute))(CannotReadException())
    End Function

    Public Sub Cleanup()
    End Sub

    Private Function CannotReadException() As Exception
        Return New NotSupportedException(My.Resources.DatabaseResources.SelectedDatabaseDoesNotAppearToBeValidMusic1DatabaseText & " " & OriginalDatabaseFile)
    End Function

End Class
