' Holds the settings for one Mixcloud upload: the audio file, name, description, tags, artwork,
' Pro-only options, host usernames, timed sections, gain and trim points. Each setter raises
' PropertyChanged only when the value changes, so a bound view stays in step. Validate checks the
' files, Pro scheduling and sections, and sets the conversion flag. ValidateAudioFile and
' ConvertAudioFileAsync both read that flag, so Validate should run first. Conversion either
' passes the original path through or writes a 320 kbps MP3 temp copy; Close deletes those copies,
' and Sections is re-sorted by start time after every change.
Imports GaldeLio.Common6
Imports GaldeLio.Multimedia6
Namespace Publishing6.Mixcloud
''' <summary>
''' Implements IPublishable through Validate and Close; ConvertAudioFileAsync is Friend and is
''' called from within the assembly.
''' </summary>
Public Class MixcloudUpload
    Implements System.ComponentModel.INotifyPropertyChanged
    Implements IPublishable

    ''' <summary>
    ''' Created only when a conversion starts, so Close can use IsValueCreated to skip cleanup
    ''' when nothing was converted.
    ''' </summary>
    Private _tempFiles As New Lazy(Of List(Of String))

    ''' <summary>
    ''' Defaults to Immediately. The IsProAccount setter forces it back to Immediately whenever Pro
    ''' is switched off.
    ''' </summary>
    Private _PublishTimeType As PublishTimeEnum = PublishTimeEnum.Immediately
    Public Property PublishTimeType As PublishTimeEnum
        Get
            Return _PublishTimeType
        End Get
        Set(value As PublishTimeEnum)
            If _PublishTimeType.Equals(value) = False Then
                _PublishTimeType = value
                NotifyPropertyChanged("PublishTimeType")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stays empty until ConvertAudioFileAsync succeeds. It then holds either AudioFile itself or
    ''' the path of the converted temp copy.
    ''' </summary>
    Private _AudioFileToUpload As String = ""
    ''' <summary>
    ''' The actual audio file that will be uploaded.
    ''' It may be the same value as AudioFile if no other processing was required.
    ''' </summary>
    Public ReadOnly Property AudioFileToUpload As String
        Get
            Return _AudioFileToUpload
        End Get
    End Property

    ''' <summary>
    ''' Written only by Validate, from the extension and from the gain and trim settings.
    ''' ConvertAudioFileAsync uses it to decide whether to convert, and ValidateAudioFile uses it to
    ''' pick the size-estimate rate.
    ''' </summary>
    Private _AudioFileRequiresConversion As Boolean
    ''' <summary>
    ''' If the audio file needs to be converted into a suitable format.
    ''' </summary>
    Public ReadOnly Property AudioFileRequiresConversion As Boolean
        Get
            Return _AudioFileRequiresConversion
        End Get
    End Property

    ''' <summary>
    ''' When False, Validate skips the existence and extension checks, so the flag can only become
    ''' True through gain or trim, and ValidateAudioFile returns success at once.
    ''' </summary>
    Public Property DoAudioFileVerification As Boolean = True

    Private _AudioFile As String = ""
    ''' <summary>
    ''' The original audio file selected, which should be of any format.
    ''' </summary>
    Public Property AudioFile As String
        Get
            Return _AudioFile
        End Get
        Set(value As String)
            ' The Is Nothing test avoids calling Equals on a null field. While the field is null,
            ' any assignment is stored and notified, even another Nothing.
            If _AudioFile Is Nothing OrElse _AudioFile.Equals(value) = False Then
                _AudioFile = value
                NotifyPropertyChanged("AudioFile")
            End If
        End Set
    End Property

    Private _ShowAudioFilenameEditor As Boolean = True
    Public Property ShowAudioFilenameEditor As Boolean
        Get
            Return _ShowAudioFilenameEditor
        End Get
        Set(value As Boolean)
            If _ShowAudioFilenameEditor.Equals(value) = False Then
                _ShowAudioFilenameEditor = value
                NotifyPropertyChanged("ShowAudioFilenameEditor")
            End If
        End Set
    End Property

    Private _Name As String = ""
    ''' <summary>
    ''' [50] A name for the audio.
    ''' </summary>
    Public Property Name As String
        Get
            Return _Name
        End Get
        Set(value As String)
            If _Name Is Nothing OrElse _Name.Equals(value) = False Then
                _Name = value
                NotifyPropertyChanged("Name")
            End If
        End Set
    End Property

    Private _PictureFilename As String = ""
    ''' <summary>
    ''' A specific artwork file.
    ''' </summary>
    Public Property PictureFilename As String
        Get
            Return _PictureFilename
        End Get
        Set(value As String)
            If _PictureFilename Is Nothing OrElse _PictureFilename.Equals(value) = False Then
                _PictureFilename = value
                NotifyPropertyChanged("PictureFilename")
            End If
        End Set
    End Property

    Private _Description As String = ""
    ''' <summary>
    ''' [10,000] A description of the audio.
    ''' </summary>
    Public Property Description As String
        Get
            Return _Description
        End Get
        Set(value As String)
            If _Description Is Nothing OrElse _Description.Equals(value) = False Then
                _Description = value
                NotifyPropertyChanged("Description")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Equals on the collection compares references, so assigning a different collection with the
    ''' same tags still replaces the field and notifies.
    ''' </summary>
    Private _Tags As New ObjectModel.ObservableCollection(Of String)
    ''' <summary>
    ''' An array of tags that should apply to the audio.
    ''' </summary>
    Public Property Tags As ObjectModel.ObservableCollection(Of String)
        Get
            Return _Tags
        End Get
        Set(value As ObjectModel.ObservableCollection(Of String))
            If _Tags Is Nothing OrElse _Tags.Equals(value) = False Then
                _Tags = value
                NotifyPropertyChanged("Tags")
            End If
        End Set
    End Property

    Private _PublishDate As Date?
    ''' <summary>
    ''' For Pro accounts - Used with PublishTimeType = Scheduled. Should contain the desired publish date of the playlist.
    ''' </summary>
    Public Property PublishDate As Date?
        Get
            Return _PublishDate
        End Get
        Set(value As Date?)
            ' While the stored date has no value, every assignment notifies, including one that
            ' also has no value.
            If _PublishDate.HasValue = False OrElse _PublishDate.Equals(value) = False Then
                _PublishDate = value
                NotifyPropertyChanged("PublishDate")
            End If
        End Set
    End Property

    Private _IsProAccount As Boolean
    Public Property IsProAccount As Boolean
        Get
            Return _IsProAccount
        End Get
        Set(value As Boolean)
            ' Only switching Pro off has side effects. The Pro-only settings are reset through
            ' their own setters, so each raises its own PropertyChanged before IsProAccount does.
            ' Switching Pro on leaves them as they are.
            If _IsProAccount.Equals(value) = False Then
                _IsProAccount = value
                If _IsProAccount = False Then
                    PublishTimeType = PublishTimeEnum.Immediately
                    DisableComments = False
                    HideStats = False
                End If
                NotifyPropertyChanged("IsProAccount")
            End If
        End Set
    End Property

    Private _DisableComments As Boolean
    ''' <summary>
    ''' [Pro] If comments should be disabled.
    ''' </summary>
    Public Property DisableComments As Boolean
        Get
            Return _DisableComments
        End Get
        Set(value As Boolean)
            If _DisableComments.Equals(value) = False Then
                _DisableComments = value
                NotifyPropertyChanged("DisableComments")
            End If
        End Set
    End Property

    Private _HideStats As Boolean
    ''' <summary>
    ''' [Pro] If stats should be hidden from listeners.
    ''' </summary>
    Public Property HideStats As Boolean
        Get
            Return _HideStats
        End Get
        Set(value As Boolean)
            If _HideStats.Equals(value) = False Then
                _HideStats = value
                NotifyPropertyChanged("HideStats")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Starts as Nothing, not an empty string as the other text fields do.
    ''' </summary>
    Private _HostUsername1 As String
    ''' <summary>
    ''' A username that should be shown as a host.
    ''' </summary>
    Public Property HostUsername1 As String
        Get
            Return _HostUsername1
        End Get
        Set(value As String)
            If _HostUsername1 Is Nothing OrElse _HostUsername1.Equals(value) = False Then
                _HostUsername1 = value
                NotifyPropertyChanged("HostUsername1")
            End If
        End Set
    End Property

    Private _HostUsername2 As String
    ''' <summary>
    ''' A username that should be shown as a host.
    ''' </summary>
    Public Property HostUsername2 As String
        Get
            Return _HostUsername2
        End Get
        Set(value As String)
            If _HostUsername2 Is Nothing OrElse _HostUsername2.Equals(value) = False Then
                _HostUsername2 = value
                NotifyPropertyChanged("HostUsername2")
            End If
        End Set
    End Property

    ''' <summary>
    ''' WithEvents lets the Handles clause on _Sections_CollectionChanged follow the field. When
    ''' Sections is replaced, VB detaches the handler from the old collection and attaches it to the
    ''' new one.
    ''' </summary>
    Private WithEvents _Sections As New TrulyObservableCollection(Of MixcloudUploadSection)
    Public Property Sections As TrulyObservableCollection(Of MixcloudUploadSection)
        Get
            Return _Sections
        End Get
        Set(value As TrulyObservableCollection(Of MixcloudUploadSection))
            If _Sections Is Nothing OrElse _Sections.Equals(value) = False Then
                ' first is True only when the field held Nothing before. Only then is the new
                ' collection sorted here; later replacements rely on the CollectionChanged
                ' handler. When SortSections assigns its sorted copy, first is False, so the
                ' setter does not sort again.
                Dim first As Boolean
                If _Sections Is Nothing Then first = True
                _Sections = value
                If first Then SortSections()
                NotifyPropertyChanged("Sections")
            End If
        End Set
    End Property

    Private Sub SortSections()
        If _Sections Is Nothing Then Exit Sub

        Dim _list As List(Of MixcloudUploadSection) = _Sections.ToList
        ' Orders by StartTime first. On a tie, a chapter comes before a track, two chapters
        ' compare by ChapterName, and two tracks compare by TrackTitle. For example, the chapter
        ' "Intro" and a track both at 0:00 sort with the chapter first.
        _list.Sort(Function(a As MixcloudUploadSection, b As MixcloudUploadSection) As Integer
                       If a.StartTime < b.StartTime Then
                           Return -1
                       ElseIf a.StartTime > b.StartTime Then
                           Return 1
                       Else
                           Dim x As Integer
                           If a.IsChapter And b.IsChapter Then
                               x = String.Compare(a.ChapterName, b.ChapterName)
                           ElseIf a.IsChapter Then
                               x = -1
                           ElseIf b.IsChapter Then
                               x = 1
                           Else
                               x = String.Compare(a.TrackTitle, b.TrackTitle)
                           End If
                           Return x
                       End If
                   End Function)
        ' A collection cannot be reordered while it raises CollectionChanged, so only a sort that
        ' changes the order swaps in a new instance and raises PropertyChanged("Sections").
        If _list.SequenceEqual(_Sections) Then Exit Sub
        Sections = New TrulyObservableCollection(Of MixcloudUploadSection)(_list)
    End Sub

    ''' <summary>
    ''' 1 leaves the level unchanged. Any other value forces conversion in Validate and is passed to
    ''' the converter as CurrentItemScaleFactor.
    ''' </summary>
    Private _CustomAudioGain As Single = 1
    Public Property CustomAudioGain As Single
        Get
            Return _CustomAudioGain
        End Get
        Set(value As Single)
            If _CustomAudioGain.Equals(value) = False Then
                _CustomAudioGain = value
                NotifyPropertyChanged("CustomAudioGain")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nothing means no trim at the start. A value forces conversion and becomes params.StartTime;
    ''' MediaEnd works the same way for EndTime.
    ''' </summary>
    Private _MediaStart As TimeSpan?
    Public Property MediaStart As TimeSpan?
        Get
            Return _MediaStart
        End Get
        Set(value As TimeSpan?)
            If _MediaStart.Equals(value) = False Then
                _MediaStart = value
                NotifyPropertyChanged("MediaStart")
            End If
        End Set
    End Property

    Private _MediaEnd As TimeSpan?
    Public Property MediaEnd As TimeSpan?
        Get
            Return _MediaEnd
        End Get
        Set(value As TimeSpan?)
            If _MediaEnd.Equals(value) = False Then
                _MediaEnd = value
                NotifyPropertyChanged("MediaEnd")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stops at the first failure. The audio-file checks return a failed result directly. The later
    ''' checks throw ArgumentException, which the Catch turns into a failed BooleanResult carrying
    ''' the message.
    ''' </summary>
    Public Function Validate() As BooleanResult Implements IPublishable.Validate
        Dim dbg As New DMethods
        dbg.EnterMethod()
        If DoAudioFileVerification Then
            If IO.File.Exists(AudioFile) = False Then
                Return dbg.PopulateResult(New BooleanResult(False, "The specified audio file was not found."))
            Else
                'Check file type is supported,
                Dim fi As New IO.FileInfo(_AudioFile)
                ' Upper-casing makes the match case-insensitive, so "mix.wav" and "MIX.Wav" both
                ' select WAV. An extension not listed, such as ".flac", fails here.
                Select Case fi.Extension.ToUpper
                    Case ".WAV" : _AudioFileRequiresConversion = True
                    Case ".MP3" : _AudioFileRequiresConversion = False
                    Case ".MP2" : _AudioFileRequiresConversion = True
                    Case ".AAC" : _AudioFileRequiresConversion = False
                    Case ".M4A" : _AudioFileRequiresConversion = False
                    Case ".MP4" : _AudioFileRequiresConversion = False
                    Case ".OGG", ".OPUS" : _AudioFileRequiresConversion = False
                    Case Else
                        Return dbg.PopulateResult(New BooleanResult(False, "The specified audio file is in an unsupported format. Supported formats are WAV, MP2, MP3, AAC, M4A, MP4, OGG, OPUS."))
                End Select
            End If
        End If

        ' Any gain other than 1, or a MediaStart or MediaEnd value, forces conversion, even for
        ' formats accepted as they are.
        If Not _AudioFileRequiresConversion AndAlso (CustomAudioGain <> 1 OrElse MediaStart.HasValue OrElse MediaEnd.HasValue) Then
            'Gain adjust or trimming will require audio file conversion.
            _AudioFileRequiresConversion = True
        End If

        Try
            ' The picture is optional; an empty or blank name skips both file checks.
            If String.IsNullOrWhiteSpace(PictureFilename) = False Then
                'Verify the file exists
                If IO.File.Exists(PictureFilename) = False Then
                    Throw New ArgumentException("The specified picture file was not found.")
                End If

                'Verify size less than Max supported size
                Dim fi As New IO.FileInfo(PictureFilename)
                'Validate file size <= 10MB
                If fi.Length > 10 * 1024 * 1024 Then
                    Throw New ArgumentException("The specified picture file is larger than the maximum supported size of 10MB.")
                End If
            End If

            ' The publish date is required only when the account is Pro and scheduled publishing
            ' is chosen; otherwise PublishDate is not checked.
            If IsProAccount AndAlso PublishTimeType = PublishTimeEnum.Scheduled Then
                If PublishDate.HasValue = False Then
                    Throw New ArgumentException("A Publish date must be specified.")
                End If
            End If

            ' Counts from 1 in the current sorted order, so the messages refer to sections as a
            ' user sees them listed.
            Dim _secNum As Integer = 1
            For Each item In Sections
                ' A section needs a chapter name, or both an artist and a title. For example,
                ' ArtistName "A" alone passes this test but fails the title check below, and
                ' ChapterName "Intro" with TrackTitle "T" fails the mixed-information test.
                If String.IsNullOrWhiteSpace(item.ChapterName) AndAlso String.IsNullOrWhiteSpace(item.ArtistName) AndAlso String.IsNullOrWhiteSpace(item.TrackTitle) Then
                    Throw New ArgumentException($"Section {_secNum} must have either a Chapter title or an Artist name and Song title.")
                End If
                If String.IsNullOrEmpty(item.ChapterName) = False AndAlso (String.IsNullOrEmpty(item.ArtistName) = False Or String.IsNullOrWhiteSpace(item.TrackTitle) = False) Then
                    Throw New ArgumentException($"Section {_secNum} cannot have both Chapter and Track information.")
                End If
                If String.IsNullOrWhiteSpace(item.ChapterName) Then
                    'Track information
                    If String.IsNullOrWhiteSpace(item.ArtistName) Then Throw New ArgumentException($"Section {_secNum} requires an artist name.")
                    If String.IsNullOrWhiteSpace(item.TrackTitle) Then Throw New ArgumentException($"Section {_secNum} requires an song title.")
                End If
                ' Zero is allowed. The upper bound is checked against the audio length in
                ' ValidateAudioFile.
                If item.StartTime < TimeSpan.Zero Then Throw New ArgumentException($"Start time for Section {_secNum} cannot be less than zero.")
                _secNum += 1
            Next

            Return BooleanResult.TrueResult
        Catch ex As Exception
            dbg.AppendException(ex)
            Return New BooleanResult(False, ex)
        Finally
            dbg.ExitMethod()
        End Try
    End Function

    ''' <summary>
    ''' Without conversion, it only copies AudioFile into AudioFileToUpload. Otherwise the work runs
    ''' on a thread-pool task, and any exception thrown there is rethrown by Await and returned as a
    ''' failed result.
    ''' </summary>
    Friend Async Function ConvertAudioFileAsync(progress As ProgressClass, silentMode As Boolean) As Threading.Tasks.Task(Of BooleanResult)
        Dim dbg As New DMethods
        dbg.EnterMethod()
        If _AudioFileRequiresConversion = False Then
            _AudioFileToUpload = _AudioFile
            dbg.ExitMethod("No conversion needed")
            Return BooleanResult.TrueResult
        End If

        Dim tempFile As String = ""
        Try
            'Convert the file
            Await Threading.Tasks.Task.Run(Sub()
                                               If progress IsNot Nothing Then
                                                   progress.CurrentActionCaption = "Converting audio file..."
                                                   progress.CurrentActionProgress = 0
                                               End If
                                               Dim cf2 As New CopyAudioFileNAudio

                                               Dim params As New CopyAudioFileParams
                                               'Create a temp filename
                                               tempFile = IO.Path.Combine(IO.Path.GetTempPath, "MixcloudTemp-" & Guid.NewGuid.ToString & ".mp3") 'Mixcloud doesn't seem to like MP3 files being in a .m4a file, so convert it.
                                               ' The path is recorded before conversion starts, so
                                               ' Close also removes a partly written file left by a
                                               ' failed conversion.
                                               _tempFiles.Value.Add(tempFile)

                                               'Set destination format
                                               params.DestinationFormat = New AudioFormat(AudioFormat.FormatTypeEnum.MP3, AudioFormat.SamplerateEnum.Rate044100Hz, AudioFormat.ChannelsEnum.Stereo, AudioFormat.BitRateEnum.Rate320Kbps)
                                               'Adjust the gain
                                               If CustomAudioGain <> 1 Then cf2.CurrentItemScaleFactor = CustomAudioGain

                                               If MediaStart.HasValue Then params.StartTime = MediaStart.Value
                                               If MediaEnd.HasValue Then params.EndTime = MediaEnd.Value

                                               If progress IsNot Nothing Then
                                                   ' The converter's percentage is forwarded to the
                                                   ' caller's progress object. The handler is attached
                                                   ' only when progress was supplied.
                                                   AddHandler cf2.AddAudioProgressEvent, Sub(ByVal sender As Object, ByVal e As CopyAudioFileBase.ProgressCancelEventArgs)
                                                                                             progress.CurrentActionProgress = e.ProgressPercentage
                                                                                         End Sub
                                               End If

                                               Dim _r = cf2.CopyAudioFile(_AudioFile, tempFile, params, silentMode)
                                               If _r <> CopyResultEnum.Success Then
                                                   ' The message gives the result code both as a number
                                                   ' and as its enum name.
                                                   Throw New ArgumentException($"The audio conversion failed with code: {CInt(_r)} ({_r.ToString})")
                                               End If

                                               ' Reached only on success; after a failed
                                               ' conversion, AudioFileToUpload keeps whatever value
                                               ' it held before.
                                               _AudioFileToUpload = tempFile
                                           End Sub)
            dbg.ExitMethod("File converted")
            Return BooleanResult.TrueResult

        Catch ex As Exception
            dbg.AppendException(ex)
            Return New BooleanResult(False, ex)
        Finally
            dbg.ExitMethod()
        End Try
    End Function

    ''' <summary>
    ''' Reads the conversion flag set by Validate, so calling it before Validate estimates the size
    ''' at the lower rate.
    ''' </summary>
    Public Function ValidateAudioFile() As BooleanResult
        Dim dbg As New DMethods
        dbg.EnterMethod()
        If DoAudioFileVerification = False Then
            dbg.ExitMethod("Audio file verification not set, no need to validate")
            Return BooleanResult.TrueResult
        End If
        Try
            'Check audio file length
            Dim ar As TimeSpanResult = MultimediaMethods.ReadAudioFileLength(AudioFile)
            ' A failure message from the length reader is rethrown, so it reaches the caller as a
            ' failed result.
            If String.IsNullOrWhiteSpace(ar.FailOrExceptionMessage) = False Then Throw New Exception(ar.FailOrExceptionMessage)
            ' The size estimate assumes 40,000 bytes per second (320 kbps) for a file to convert,
            ' else 16,000. For example, a 60-minute file to convert gives 3,600 s × 40,000 =
            ' 144,000,000 bytes. The 500 MB limit (524,288,000 bytes) is then reached at about
            ' 13,107 s, about 3 hours 38 minutes.
            Dim bitrate As Double = If(_AudioFileRequiresConversion, 40000, 16000)
            Dim bitrateInKBps = bitrate
            ' CInt overflows beyond 2,147,483,647 bytes, which is about 53,687 s (15 hours) of
            ' audio to convert. The resulting OverflowException is caught and returned as a failure.
            Dim fileSize As Integer = CInt(ar.Result.TotalMilliseconds / 1000 * bitrateInKBps)
            If fileSize > 500 * 1024 * 1024 Then Throw New ArgumentException("The specified audio file would be larger than the maximum supported file size of 500MB after conversion.")

            Dim _sectionnum As Integer = 1
            For Each item In Sections
                ' A section must start strictly inside the audio. With a length of 3,600,000 ms, a
                ' section at 3,600,000 ms fails as equal, while one at 3,599,999 ms passes.
                If item.StartTime.TotalMilliseconds = ar.Result.TotalMilliseconds Then
                    Throw New ArgumentException($"Start time for Section {_sectionnum} is equal to the duration of the specified audio file.")
                ElseIf item.StartTime.TotalMilliseconds > ar.Result.TotalMilliseconds Then
                    Throw New ArgumentException($"Start time for Section {_sectionnum} is after the duration of the specified audio file.")
                End If
                _sectionnum += 1
            Next
            dbg.ExitMethod("Valid")
            Return BooleanResult.TrueResult
        Catch ex As Exception
            dbg.AppendException(ex)
            Return New BooleanResult(False, ex)
        Finally
            dbg.ExitMethod()
        End Try
    End Function

    ''' <summary>
    ''' Fires on every add, remove or move. This causes a full re-sort, which replaces the
    ''' collection when the order changes.
    ''' </summary>
    Private Sub _Sections_CollectionChanged(ByVal sender As Object, ByVal e As System.Collections.Specialized.NotifyCollectionChangedEventArgs) Handles _Sections.CollectionChanged
        ' HasSections has no backing field, so this handler is the place that announces it may
        ' have changed after every add or remove.
        SortSections()
        NotifyPropertyChanged("HasSections")
    End Sub

    ''' <summary>
    ''' Computed on every read from the current collection. It throws if Sections has been set to
    ''' Nothing.
    ''' </summary>
    Public ReadOnly Property HasSections As Boolean
        Get
            Return _Sections.Count > 0
        End Get
    End Property

    ''' <summary>
    ''' Each deletion has its own Try, so one failure does not stop the remaining files from being
    ''' deleted. The list is not cleared, so calling Close again tries the same paths again.
    ''' </summary>
    Public Sub Close() Implements IPublishable.Close
        If _tempFiles.IsValueCreated Then
            For Each item In _tempFiles.Value
                Try
                    Call GeneralEx.DFSDelete(item)
                Catch ex As Exception

                End Try
            Next
        End If
    End Sub

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Every setter and the section handler raise change notifications through this method, passing
    ''' the property name as a string.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
    End Sub


End Class
End Namespace
