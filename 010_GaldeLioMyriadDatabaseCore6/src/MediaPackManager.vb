Imports System.IO
Imports System.IO.Compression
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6

''' <summary>
''' Installs media packs: a folder, or a .zip of it, holding exported transport files and a
''' contents.csv that lists each file with its item type and sweeper flag. Each file is imported
''' into a free media id of its item type.
''' </summary>
Public Class MediaPackManager

    Public Const ContentsFilename As String = "contents.csv"

    ''' <summary>
    ''' One line of contents.csv.
    ''' </summary>
    Public Class MediaPackContentsItem
        Public Property Filename As String
        Public Property ItemType As MediaItemTypes
        Public Property IsSweeper As Boolean

        Public Sub New(filename As String, itemType As MediaItemTypes, isSweeper As Boolean)
            Me.Filename = filename
            Me.ItemType = itemType
            Me.IsSweeper = isSweeper
        End Sub
    End Class

    Private ReadOnly _MyriadDatabase As MyriadDatabase

    Public Sub New(database As MyriadDatabase)
        _MyriadDatabase = database
    End Sub

#Region "Contents file"

    ''' <summary>
    ''' Writes the contents file: a header line, then file name (quoted), item type number and
    ''' sweeper flag, one item a line.
    ''' </summary>
    Public Shared Async Function WriteMediaPackContentsAsync(filename As String, items As List(Of MediaPackContentsItem), silentMode As Boolean) As Task(Of Boolean)
        Try
            Using sw As New StreamWriter(filename, False, Text.Encoding.UTF8)
                Await sw.WriteLineAsync("Filename,ItemType,IsSweeper")
                For Each item In items
                    Await sw.WriteLineAsync($"""{If(item.Filename, "").Replace("""", """""")}"",{CInt(item.ItemType)},{If(item.IsSweeper, 1, 0)}")
                Next
            End Using
            Return True
        Catch ex As Exception
            ___BRDebug.ReportError(filename, ex, silentMode, False)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reads a contents file written by WriteMediaPackContentsAsync; lines it can't read are
    ''' skipped.
    ''' </summary>
    Public Shared Function ReadMediaPackContents(filename As String) As List(Of MediaPackContentsItem)
        Dim items As New List(Of MediaPackContentsItem)
        Dim first = True
        For Each line In File.ReadAllLines(filename)
            If first Then first = False : Continue For
            If String.IsNullOrWhiteSpace(line) Then Continue For
            Dim fields As New List(Of String)
            Dim sb As New Text.StringBuilder, quoted = False, i = 0
            Do While i < line.Length
                Dim c = line(i)
                If quoted Then
                    If c = """"c AndAlso i + 1 < line.Length AndAlso line(i + 1) = """"c Then
                        sb.Append(c) : i += 1
                    ElseIf c = """"c Then
                        quoted = False
                    Else
                        sb.Append(c)
                    End If
                ElseIf c = """"c Then
                    quoted = True
                ElseIf c = ","c Then
                    fields.Add(sb.ToString) : sb.Clear()
                Else
                    sb.Append(c)
                End If
                i += 1
            Loop
            fields.Add(sb.ToString)
            Dim itemType As Integer
            If fields.Count < 3 OrElse fields(0) = "" OrElse Not Integer.TryParse(fields(1), itemType) Then Continue For
            items.Add(New MediaPackContentsItem(fields(0), CType(itemType, MediaItemTypes), fields(2).Trim = "1"))
        Next
        Return items
    End Function

#End Region

#Region "Download / import"

    ''' <summary>
    ''' Fetches the pack at the location (a web address, or a file or folder) and installs it.
    ''' </summary>
    Public Async Function DownloadMediaPackAsync(location As String, progress As ProgressClass) As Task(Of IntegerResult)
        Dim downloadProgress As ProgressItem = Nothing, checkProgress As ProgressItem = Nothing, importProgress As ProgressItem = Nothing
        If progress IsNot Nothing Then
            downloadProgress = New ProgressItem(My.Resources.TaskResources.DownloadMediaPackText)
            progress.AddAction(downloadProgress)
            checkProgress = New ProgressItem(My.Resources.DatabaseResources.CheckUnpackMediaPackText)
            progress.AddAction(checkProgress)
            importProgress = New ProgressItem(My.Resources.DatabaseResources.ImportMediaPackText)
            progress.AddAction(importProgress)
        End If
        Dim workFolder = Path.Combine(Path.GetTempPath, "MyriadMediaPack", Date.UtcNow.ToString("yyyy-MM-dd HH-mm-ss"))
        Dim packFile = location
        If Uri.IsWellFormedUriString(location, UriKind.Absolute) AndAlso location.StartsWith("http", StringComparison.OrdinalIgnoreCase) Then
            Directory.CreateDirectory(workFolder)
            packFile = Path.Combine(workFolder, "mediapack.zip")
            Dim client = HttpController.GetCustomHttpClient(TimeSpan.FromMinutes(30))
            Using response = Await client.GetAsync(location, Net.Http.HttpCompletionOption.ResponseHeadersRead)
                response.EnsureSuccessStatusCode()
                Using source = Await response.Content.ReadAsStreamAsync(), target = File.Create(packFile)
                    Await source.CopyToAsync(target)
                End Using
            End Using
        End If
        If downloadProgress IsNot Nothing Then downloadProgress.Progress = 100
        Return Await ImportMediaPackAsync(packFile, Path.Combine(workFolder, "unpacked"), checkProgress, importProgress)
    End Function

    ''' <summary>
    ''' Unpacks the pack (a .zip) into unpackFolder, or takes the folder itself, then imports each
    ''' file the contents file lists. The result is the number of items imported.
    ''' </summary>
    Public Async Function ImportMediaPackAsync(location As String, unpackFolder As String, checkProgress As ProgressItem, importProgress As ProgressItem) As Task(Of IntegerResult)
        Dim files = Await ImportMediaPackFilesAsync(location, unpackFolder, checkProgress, importProgress)
        If files.Result Is Nothing Then Return New IntegerResult(0, files.FailMessage)
        Return New IntegerResult(files.Result.Where(Function(f) f.Success).Count)
    End Function

    ''' <summary>
    ''' As ImportMediaPackAsync; the result is each file the contents list names, with the media id
    ''' it went into and whether it was imported (Nothing, with the reason, when the pack can't be read).
    ''' </summary>
    Public Async Function ImportMediaPackFilesAsync(location As String, unpackFolder As String, checkProgress As ProgressItem, importProgress As ProgressItem) As Task(Of ObjectResult(Of List(Of MyriadMedia.ImportFileDetailsClass)))
        If String.IsNullOrWhiteSpace(location) Then Return New ObjectResult(Of List(Of MyriadMedia.ImportFileDetailsClass))(Nothing, My.Resources.TaskResources.NoMediaPackLocationText)
        Dim packFolder As String
        If Directory.Exists(location) Then
            packFolder = location
        ElseIf File.Exists(location) Then
            Directory.CreateDirectory(unpackFolder)
            Await Task.Run(Sub() ZipFile.ExtractToDirectory(location, unpackFolder))
            packFolder = unpackFolder
        Else
            Return New ObjectResult(Of List(Of MyriadMedia.ImportFileDetailsClass))(Nothing, String.Format(Localisation.My.Resources.GeneralResources.FileNotFound0Text, location))
        End If
        Dim contentsFile = Directory.GetFiles(packFolder, ContentsFilename, SearchOption.AllDirectories).FirstOrDefault
        If contentsFile Is Nothing Then Return New ObjectResult(Of List(Of MyriadMedia.ImportFileDetailsClass))(Nothing, String.Format(Localisation.My.Resources.GeneralResources.FileNotFound0Text, ContentsFilename))
        Dim items = ReadMediaPackContents(contentsFile)
        If checkProgress IsNot Nothing Then checkProgress.Progress = 100

        ' Free media ids, read once for each item type and sweeper flag.
        Dim freeIds As New Dictionary(Of String, Queue(Of Integer))
        For Each grp In items.GroupBy(Function(it) $"{CInt(it.ItemType)}|{it.IsSweeper}")
            Dim first = grp.First
            Dim ids = Await _MyriadDatabase.Media.ReadAvailableMediaIdsByItemTypeAsync(first.ItemType, first.IsSweeper, grp.Count)
            freeIds(grp.Key) = New Queue(Of Integer)(If(ids?.Result, New List(Of Integer)))
        Next

        Dim files As New List(Of MyriadMedia.ImportFileDetailsClass), index = 0
        Dim folder = Path.GetDirectoryName(contentsFile)
        For Each item In items
            index += 1
            Dim queue = freeIds($"{CInt(item.ItemType)}|{item.IsSweeper}")
            Dim file = New MyriadMedia.ImportFileDetailsClass With {.Filename = Path.Combine(folder, item.Filename), .Params = New MyriadMedia.ImportTransportFileParams}
            files.Add(file)
            If queue.Count > 0 AndAlso IO.File.Exists(file.Filename) Then
                file.MediaId = queue.Dequeue
                Dim result = Await _MyriadDatabase.Media.ImportTransportFileAsync(file.MediaId, file.Filename, file.Params, True)
                file.Success = result.Success
            Else
                file.Skipped = True
            End If
            If importProgress IsNot Nothing Then importProgress.Progress = index / items.Count * 100
        Next
        Return New ObjectResult(Of List(Of MyriadMedia.ImportFileDetailsClass))(files)
    End Function

#End Region

End Class
