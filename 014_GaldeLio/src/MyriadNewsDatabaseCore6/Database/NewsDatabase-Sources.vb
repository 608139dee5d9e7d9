' Holds two separate NewsDatabase members. A shared routine writes icon bitmaps from the
' application's image resource dictionaries to a folder as PNG files. An instance method saves the
' enabled state of news sources to the Sources table in one batched command. The export skips
' icons already in the folder and swallows errors for each icon and each dictionary, while the
' save logs failures and rethrows them.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.IO
Imports System.Text
Imports System.Windows
Imports System.Windows.Media.Imaging
Imports GaldeLio.Common6
Imports GaldeLio.MyriadNewsDatabaseCore6.Sources
Namespace MyriadNewsDatabaseCore6.Database

Partial Public Class NewsDatabase
    Implements INotifyPropertyChanged

    Public Shared Async Function ExportNewsCategoryIconsToFolder(imagesDir As String) As Task

        ' Awaiting an already completed task adds no asynchrony, so the rest of the body runs
        ' synchronously on the caller's thread.
        Await Task.CompletedTask

        Dim imageFiles = My.Computer.FileSystem.GetFiles(imagesDir, FileIO.SearchOption.SearchTopLevelOnly, "*.png")

        For Each resourceDict In Windows.Application.Current.Resources.MergedDictionaries
            Try
                If Not resourceDict.Source.OriginalString.Contains("ImageResources") Then
                    Continue For
                End If

                ' Only distinct string keys that start with ico. are treated as icon ids; all
                ' other keys are ignored.
                Dim iconIds = resourceDict.Keys.Cast(Of Object).Distinct().Where(Function(c) TypeOf c Is String AndAlso c.StartsWith("ico.")).ToList

                For Each iconId As String In iconIds

                    ' Icons whose PNG already exists are skipped, which also keeps
                    ' FileMode.CreateNew from failing on an existing file.
                    If imageFiles.Any(Function(file) file.EndsWith(iconId & ".png")) Then
                        Continue For
                    End If

                    Try
                        Dim bmp = CType(resourceDict(iconId), BitmapImage)

                        Dim encoder = New PngBitmapEncoder
                        encoder.Frames.Add(BitmapFrame.Create(bmp))
                        Using ms = New FileStream(Path.Combine(imagesDir, iconId & ".png"), FileMode.CreateNew)
                            encoder.Save(ms)
                        End Using
                    Catch ex As Exception
                    End Try
                Next

            Catch ex As Exception
            End Try
        Next

    End Function

    Public Async Function SaveSourcesEnabledAsync(sources As IEnumerable(Of NewsSource)) As Task

        ' An empty collection returns before any connection is opened.
        If sources?.Count = 0 Then Exit Function

        Dim sqlBuilder As Text.StringBuilder

        Try
            Using connection = Await GetNewDbConnectionAsync()

                sqlBuilder = New Text.StringBuilder

                For Each source In sources
                    ' One UPDATE statement is appended per source, so a single round trip updates
                    ' all of them. The Boolean is written as its Integer conversion.
                    sqlBuilder.AppendLine($"UPDATE [Sources] SET [IsEnabled] = {CType(source.IsEnabled, Integer)} WHERE [Reference] = {source.Reference};")
                Next

                Using command As New SqlCommand(sqlBuilder.ToString, connection)
                    Await command.ExecuteNonQueryRetryAsync(5, 250)
                End Using
            End Using

        Catch ex As Exception
            ' Failures are logged and then rethrown, so the caller can tell whether the save
            ' succeeded.
            ___BRDebug.AppendException2(ex)
            Throw
        Finally
            sqlBuilder = Nothing
        End Try

    End Function


End Class
End Namespace
