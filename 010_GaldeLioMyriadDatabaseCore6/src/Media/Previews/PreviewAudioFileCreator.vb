' Turns a full-length audio file into a smaller Opus preview at 48 kHz, keeping the source's
' channel count and using the requested bit rate, trimmed to MediaStart–MediaEnd. CreatePreview
' checks the source, reads its format and encodes into a temporary file in the destination folder.
' It then replaces any existing destination with that file and copies the source's last-write time
' onto it. The converter's progress events are attached only for the length of the call. They flow
' through HandleConverterProgress into ProgressChanged and the optional Progress object. On any
' failure the temporary file is deleted if possible and the exception is passed on.
Imports System.IO
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadCore6.GeneralEx
Imports GaldeLio.Multimedia6


Namespace Media.Previews
''' <summary>
''' Helper class to create a preview (smallish lower bitrate) file from a full length media file
''' </summary>
Public Class PreviewAudioFileCreator

    ''' <summary>
    ''' Parameters to pass to CreatePreview
    ''' </summary>
    Public Class CreatePreviewFileParams
        Public Property BitRate As AudioFormat.BitRateEnum
        Public Property SourceFile As String
        Public Property DestFile As String
        Public Property FilePart As GaldeLio.MyriadCore6.MediaFilePartFlags
        Public Property MediaStart As TimeSpan
        Public Property MediaEnd As TimeSpan
        ''' <summary>
        ''' Optional list supplied by the caller; each temporary Opus filename is added to it before
        ''' encoding starts.
        ''' </summary>
        Public AppTempConversionFiles As List(Of String)
    End Class


    Public Event ProgressChanged(sender As Object, e As CopyAudioFileBase.ProgressCancelEventArgs)
    Public Property Progress As GaldeLio.Common6.ProgressClass
    ''' <summary>
    ''' Creates a file to play during previews. 
    ''' </summary>
    ''' <returns>The filename of the created file</returns>
    ''' <remarks>
    ''' Creates an opus file</remarks>
    Public Function CreatePreview(ByVal params As CreatePreviewFileParams) As String


        ___BRDebug.EnterMethod2(DebugMode.DetailedApplication, $"Converting {params.SourceFile} to {params.DestFile} from {params.MediaStart.ToString} to {params.MediaEnd.ToString}")
        ' Any failure rethrows, so a caller only ever gets back DestFile.
        CreatePreview = ""
        Dim ConvertedFile As String = ""
        Using Converter As New CopyAudioFileNAudio(False)
            Try
                ' The handlers are attached inside the Try so that the Finally block removes them
                ' on every path.
                AddHandler Converter.ScanAudioProgressEvent, AddressOf HandleConverterProgress
                AddHandler Converter.AddAudioProgressEvent, AddressOf HandleConverterProgress
                If Not My.Computer.FileSystem.FileExists(params.SourceFile) Then Throw New FileNotFoundException(String.Format(My.Resources.DatabaseResources.MediaFile0CouldNotBeFoundText, params.SourceFile))
                Dim SourceFormat As AudioFormat = MultimediaMethods.ReadAudioFormatFromAudioFile(params.SourceFile)
                ' A format that can't be read is reported as a FileNotFoundException, the same
                ' type as a missing file.
                If SourceFormat Is Nothing Then Throw New FileNotFoundException(String.Format(Global.GaldeLio.MyriadDatabaseCore6.My.Resources.MultimediaResources.AudioFormatCouldNotBeReadFromMediaFile0Text, params.SourceFile))
                Dim CopyAudioFileParams As New CopyAudioFileParams With {
                    .DestinationFormat = New AudioFormat(AudioFormat.FormatTypeEnum.Opus, AudioFormat.SamplerateEnum.R48000_48kHz, SourceFormat.Channels, params.BitRate)
                }
                CopyAudioFileParams.StartTime = params.MediaStart
                CopyAudioFileParams.EndTime = params.MediaEnd
                'Do conversion
                ConvertedFile = GetTempFilename(Path.GetDirectoryName(params.DestFile), "opus")
                If params.AppTempConversionFiles IsNot Nothing Then
                    Try
                        ' Failing to record the temporary name is ignored and does not stop the
                        ' conversion.
                        params.AppTempConversionFiles.Add(ConvertedFile)
                    Catch ex As Exception
                    End Try
                End If
                ___BRDebug.Append($"Encoding {params.SourceFile} to Opus", DebugMode.DetailedApplication, DebugIndent.None)
                ' Any result other than Success becomes an exception carrying the converter's own
                ' error text. The Catch below then removes the partial temporary file.
                If Converter.CopyAudioFile(params.SourceFile, ConvertedFile, CopyAudioFileParams, True) <> CopyResultEnum.Success Then Throw New Exception(Converter.GetLastErrorDescription)
                If My.Computer.FileSystem.FileExists(params.DestFile) Then
                    ___BRDebug.Append($"Destination file {params.DestFile} exists, deleting", DebugMode.DetailedApplication, DebugIndent.None)
                    ' RenameFile will not overwrite an existing file, so an old preview is deleted
                    ' first.
                    GeneralEx.DFSDelete(params.DestFile)
                End If
                ___BRDebug.Append($"Renaming {ConvertedFile} to {params.DestFile}", DebugMode.DetailedApplication, DebugIndent.None)
                My.Computer.FileSystem.RenameFile(ConvertedFile, IO.Path.GetFileName(params.DestFile))
                'Set the LastWrite time to be the same as the original file
                Dim OriginalFileInfo As New IO.FileInfo(params.SourceFile)
                Dim NewFileInfo As New IO.FileInfo(params.DestFile)
                ' The preview gets the source's modification time rather than the time it was
                ' encoded.
                NewFileInfo.LastWriteTimeUtc = OriginalFileInfo.LastWriteTimeUtc

                CreatePreview = params.DestFile
            Catch ex As Exception
                ' ConvertedFile may still be empty, or already renamed if a later step failed; in
                ' either case the delete error is swallowed.
                Try
                    'Delete created file on failure
                    My.Computer.FileSystem.DeleteFile(ConvertedFile)
                Catch ex2 As Exception

                End Try
                ___BRDebug.AppendException2(ex)
                ' Rethrows the original exception with its stack trace, after logging it.
                Throw
            Finally
                RemoveHandler Converter.ScanAudioProgressEvent, AddressOf HandleConverterProgress
                RemoveHandler Converter.AddAudioProgressEvent, AddressOf HandleConverterProgress
                ___BRDebug.ExitMethod2(DebugMode.DetailedApplication, "")
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Raises ProgressChanged with the converter's own event args, then copies the percentage into
    ''' Progress when one is set.
    ''' </summary>
    Private Sub HandleConverterProgress(sender As Object, e As CopyAudioFileBase.ProgressCancelEventArgs)
        RaiseEvent ProgressChanged(Me, e)
        If Progress IsNot Nothing Then
            Progress.CurrentActionProgress = e.ProgressPercentage
        End If
    End Sub
End Class
End Namespace
