' Derives a media item's title and artists from a file name, and provides helpers that read an APE
' tag value and build a reference string from a file's folder and name.
' SetTitleAndArtistsFromFilename splits the base name on dashes, or on hashes when no dash is
' present, passes the artist parts to AddArtist and writes the result to ItemTitle. The two
' private helpers change no state and only return a value.
Imports System.ComponentModel
Imports System.IO
Imports GaldeLio.Common6
Imports GaldeLio.Licensing6
Imports GaldeLio.Myriad.DAL
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCoreGrpc6
Imports GaldeLio.MyriadMediaEngineCore6.Common6

Partial Public Class MediaItem
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Returns False only for blank input, before anything is changed; every other path sets
    ''' ItemTitle and returns True.
    ''' </summary>
    Public Function SetTitleAndArtistsFromFilename(filename As String, importSplitFilenameTitleFirst As Boolean) As Boolean
        If String.IsNullOrWhiteSpace(filename) Then Return False
        Dim scaleCategory As String
        Dim newTitle As String = ""
        Dim filenameParts() As String
        Dim msg As String

        scaleCategory = Path.GetFileNameWithoutExtension(filename)
        filenameParts = scaleCategory.Split("-"c)
        ' The '#' split is tried only when the dash split yields a single part.
        If filenameParts.Count <= 1 Then filenameParts = scaleCategory.Split("#"c)

        Select Case filenameParts.Count
            Case 0
                newTitle = scaleCategory
            Case 1
                newTitle = filenameParts(0).Trim
            Case Is >= 2
                ' A five-part name whose middle three parts are four characters each, e.g.
                ' "A-1234-5678-9012-B", is not split, so no artists are added and newTitle stays
                ' empty until the fallback below.
                If filenameParts.Count <> 5 OrElse filenameParts(1).Length <> 4 OrElse filenameParts(2).Length <> 4 OrElse filenameParts(3).Length <> 4 Then            'Ignore Priority filenames
                    If importSplitFilenameTitleFirst Then
                        msg = String.Format("Processing filename as Title-Artist '{0}', parts count: {1}", scaleCategory, filenameParts.Count)
                        BRDebug.Append(msg, DebugMode.Verbose, DebugIndent.None)
                        newTitle = filenameParts.FirstOrDefault.Trim

                        ' Title-first: "Song - Artist A - Artist B" gives the title "Song" and the
                        ' artists "Artist A" and "Artist B". Empty parts, as from "--", are
                        ' skipped.
                        For Each artist In filenameParts.Skip(1)
                            If artist > "" Then
                                msg = String.Format("Adding Artist '{0}'", artist.Trim)
                                BRDebug.Append(msg, DebugMode.Verbose, DebugIndent.None)
                                AddArtist(0, artist.Trim)
                            End If
                        Next
                    Else
                        msg = String.Format("Processing filename as Artist-Title '{0}', parts count: {1}", scaleCategory, filenameParts.Count)
                        BRDebug.Append(msg, DebugMode.Verbose, DebugIndent.None)
                        'Artist-Title
                        For Each artist In filenameParts.Take(filenameParts.Count - 1)
                            If artist > "" Then
                                msg = String.Format("Adding Artist '{0}'", artist.Trim)
                                BRDebug.Append(msg, DebugMode.Verbose, DebugIndent.None)
                                AddArtist(0, artist.Trim)
                            End If
                        Next
                        newTitle = filenameParts.LastOrDefault.Trim
                    End If
                End If  'Ignore Priority filenames
                msg = String.Format("NewTitle: '{0}'", If(newTitle, ""))
                BRDebug.Append(msg, DebugMode.Verbose, DebugIndent.None)
        End Select

        ' An empty title, such as from a skipped five-part name, falls back to the whole base
        ' name. "<Unknown>" is used only if that is blank too.
        If String.IsNullOrWhiteSpace(newTitle.Trim) Then newTitle = Path.GetFileNameWithoutExtension(filename)
        If String.IsNullOrWhiteSpace(newTitle.Trim) Then newTitle = "<Unknown>"

        Dim titleStartIdx As Integer
        ' A leading token equal to MediaId is dropped, so "1234 Song" for item 1234 becomes
        ' "Song". The length check keeps a title that is only the ID.
        If ModGeneral.ParseLine(newTitle, 1, " ", titleStartIdx, True, True) = MediaId.ToString AndAlso titleStartIdx < newTitle.Length Then
            newTitle = Mid(newTitle, titleStartIdx + 1)
        End If

        ItemTitle = newTitle

        Return True
    End Function

    ''' <summary>
    ''' An existing non-empty value is returned unchanged, so the tag fills only empty fields. A
    ''' missing item or a failed lookup yields "".
    ''' </summary>
    Private Function GetApeTag(ape_tag As TagLib.Ape.Tag, tagKey As String, currentValue As String) As String
        If currentValue > "" Then Return currentValue
        Try
            Dim ape_item As TagLib.Ape.Item

            ape_item = ape_tag.GetItem(tagKey)
            If ape_item IsNot Nothing AndAlso ape_item.ToString > "" Then
                Return ape_item.ToString
            End If
        Catch ex As Exception
            'The Ape Tag will not always contain the value
        End Try
        Return ""
    End Function

    Private Function GetSS32ReferenceFromFilename(filename As String) As String
        If String.IsNullOrEmpty(filename) Then Return Nothing
        'Use the myriad reference but add last part of folder name

        Dim secondaryReferenceSource As String = Path.GetFileNameWithoutExtension(filename)

        ' Names under three characters are returned as they stand, since two characters are
        ' removed below.
        If secondaryReferenceSource.Length < 3 Then Return secondaryReferenceSource

        Try
            Dim folder As DirectoryInfo = Directory.GetParent(filename)
            If folder IsNot Nothing AndAlso folder.Name > "" Then
                ' Replaces the first two characters of the name with the parent folder name, so
                ' "Music\ABC\XY1234.mp3" gives "ABC1234".
                Return String.Format("{0}{1}", folder.Name, secondaryReferenceSource.Substring(2))
            End If
        Catch ex As Exception
            'Ignore errors with file/folder and return null
        End Try

        Return Nothing
    End Function

End Class
