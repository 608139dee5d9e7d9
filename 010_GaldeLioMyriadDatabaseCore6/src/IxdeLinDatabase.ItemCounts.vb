' Counts library items for two media types with two scalar queries run in turn on one connection,
' and returns a dictionary keyed Jingle and Song. Exceptions are logged rather than thrown.
Imports System.ComponentModel
Imports GaldeLio.Common6
Imports GaldeLio.Common6.MediaFile
Imports GaldeLio.Common6.Base
Imports System.Linq
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports Telerik.Windows.Controls
Imports Microsoft.CognitiveServices.Speech.PronunciationAssessment
Imports GaldeLio.Common6.MediaMetaBase
Imports NAudio.Wave.SampleProviders

Partial Public Class IxdeLinDatabase
    Implements INotifyPropertyChanged

    Public Async Function GetItemCountsAsync() As Task(Of Dictionary(Of MediaItemTypes, Integer))
        ' The Lazy creates the dictionary only on the first Add. If the first query fails, no
        ' dictionary exists and the caller gets Nothing. If only the second fails, the returned
        ' dictionary holds just Jingle.
        Dim _Results As New Lazy(Of Dictionary(Of MediaItemTypes, Integer))

        Try
            Using _Connection As SqlConnection = Await GetConnectionAsync
                ' Items in a Non-Music category count as jingles. Deleted rows, IDs of zero or
                ' less, and rows whose Title plus Artist1 is empty are left out.
                Dim SQL As String = "SELECT COUNT(DISTINCT Library.LibraryID) FROM [Library] 
LEFT JOIN [LibraryCategories] ON [Library].[LibraryId] = [LibraryCategories].LibraryId
LEFT JOIN [Categories] ON [Categories].[CategoryId] = [LibraryCategories].[CategoryId] 
WHERE [Categories].[CategoryType] = 'Non-Music'
AND Library.LibraryID > 0 
AND Library.Deleted =0
AND LEN(Title + Artist1) > 0"

                Using COM As New SqlClient.SqlCommand(SQL, _Connection)
                    _Results.Value.Add(MediaItemTypes.Jingle, CInt(Await DatabaseMethods.ExecuteScalarRetryAsync(COM)))
                End Using

                ' Uses the same filters with the category test inverted, so an item linked to both
                ' a Non-Music and another category is counted in both totals.
                SQL = "SELECT COUNT(DISTINCT Library.LibraryID) FROM [Library] 
LEFT JOIN [LibraryCategories] ON [Library].[LibraryId] = [LibraryCategories].LibraryId
LEFT JOIN [Categories] ON [Categories].[CategoryId] = [LibraryCategories].[CategoryId] 
WHERE [Categories].[CategoryType] <> 'Non-Music'
AND Library.LibraryID > 0 
AND Library.Deleted =0
AND LEN(Title + Artist1) > 0"

                Using COM As New SqlClient.SqlCommand(SQL, _Connection)
                    _Results.Value.Add(MediaItemTypes.Song, CInt(Await DatabaseMethods.ExecuteScalarRetryAsync(COM)))
                End Using

            End Using
        Catch ex As Exception
            ___BRDebug.AppendException2(ex)
        End Try

        If _Results.IsValueCreated Then
            Return _Results.Value
        Else
            Return Nothing
        End If
    End Function

End Class
