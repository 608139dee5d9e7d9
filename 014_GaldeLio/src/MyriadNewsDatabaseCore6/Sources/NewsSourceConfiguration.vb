' Holds the settings of one news source, loads them from and saves them to an XML file, and keeps
' two on-disk lists of audio and story references that have already been processed. Read hands XML
' files to ReadFromXmlFile. That method assigns each setting through its property setter, builds
' the text and audio source objects from their type elements, then rebuilds the derived full paths
' and clears IsEdited. Save wraps ToXElement in a newsSource root and writes it under the news
' database's Sources folder. Most setters mark the configuration edited through
' NotifyEditedPropertyChanged, and FullTextPath and FullAudioPath are recomputed from BasePath and
' each source's SubPath. The processed lists take their file paths from LoadProcessedAudioList and
' LoadProcessedStoryList, so those calls come before any add.
Imports System.ComponentModel
Imports System.IO
Imports System.Text.RegularExpressions
Imports GaldeLio.Common6
Imports GaldeLio.MyriadMediaEngineCore6.MediaEngineCoreMethods
Imports GaldeLio.MyriadNewsDatabaseCore6.Processing


Namespace MyriadNewsDatabaseCore6.Sources
  ''' <summary>
  ''' Implements INotifyPropertyChanged so bound editors see setting changes, including those
  ''' forwarded from the nested text, audio and text-modifier objects.
  ''' </summary>
  Public Class NewsSourceConfiguration
    Implements INotifyPropertyChanged


    ''' <summary>
    ''' Fields start at their initializers, for example FTP port 21, a check interval of one minute
    ''' and a clear count of 10, until Read or the setters change them.
    ''' </summary>
    Public Sub New()

    End Sub

    'Property events
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Raises a change notice without touching IsEdited; used by setters whose changes should not
    ''' by themselves mark the configuration as unsaved, such as BasePath, the full paths and the
    ''' captured media id.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(propName As String)
      RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub
    ''' <summary>
    ''' Marks the configuration edited before notifying, so any setting routed here shows as unsaved
    ''' until Save or ReadFromXmlFile clears IsEdited; setting IsEdited may raise its own notice
    ''' first.
    ''' </summary>
    Protected Friend Sub NotifyEditedPropertyChanged(propName As String)
      IsEdited = True
      RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub


    ''' <summary>
    ''' Path of the file last read or saved: Read stores the name it was given, and Save replaces it
    ''' with the combined Sources-folder path.
    ''' </summary>
    Private _configFilename As String = ""


#Region " XML Settings FIELDS "
    ''' <summary>
    ''' Owning news source. Save uses its NewsDatabase file locations to choose the output folder
    ''' and ToXElement writes its Name, so it must be set before either is called. Changing it does
    ''' not mark the configuration edited.
    ''' </summary>
    Public Property NewsSource As NewsSource
      Get
        Return _NewsSource
      End Get
      Set(value As NewsSource)
        If _NewsSource Is Nothing OrElse Not _NewsSource.Equals(value) Then
          _NewsSource = value
          NotifyPropertyChanged("NewsSource")
        End If
      End Set
    End Property
    Private _NewsSource As NewsSource

#End Region

    ''' <summary>
    ''' Unsaved-changes flag. Its setter uses the plain notifier because routing through
    ''' NotifyEditedPropertyChanged would set IsEdited again from inside its own setter.
    ''' </summary>
    Public Property IsEdited As Boolean
      Get
        Return _IsEdited
      End Get
      Set(value As Boolean)
        If _IsEdited.Equals(value) = False Then
          _IsEdited = value
          NotifyPropertyChanged("IsEdited")
        End If
      End Set
    End Property
    Private _IsEdited As Boolean

#Region " Text Config FIELDS "
    ''' <summary>
    ''' Kind of text source. GetFullPaths picks the separator style for both paths from this value,
    ''' which is why the setter also raises notices for FullTextPath and FullAudioPath.
    ''' </summary>
    Public Property TextConfigurationType As NewsSourceTextBase.TextSourceTypeEnum
      Get
        Return _TextConfigurationType
      End Get
      Set(value As NewsSourceTextBase.TextSourceTypeEnum)
        If _TextConfigurationType.Equals(value) = False Then
          _TextConfigurationType = value

          NotifyEditedPropertyChanged("TextConfigurationType")
          NotifyPropertyChanged("FullTextPath")
          NotifyPropertyChanged("FullAudioPath")
        End If
      End Set
    End Property
    ''' <summary>
    ''' Ftp until ReadFromXmlFile assigns the parsed type.
    ''' </summary>
    Private _TextConfigurationType As NewsSourceTextBase.TextSourceTypeEnum = NewsSourceTextBase.TextSourceTypeEnum.Ftp

    ''' <summary>
    ''' Kind of audio source; ReadFromXmlFile forces it to None whenever no audio source object
    ''' could be built for the type it read.
    ''' </summary>
    Public Property AudioConfigurationType As NewsSourceAudioBase.AudioSourceTypeEnum
      Get
        Return _AudioConfigurationType
      End Get
      Set(value As NewsSourceAudioBase.AudioSourceTypeEnum)
        If _AudioConfigurationType.Equals(value) = False Then
          _AudioConfigurationType = value

          NotifyEditedPropertyChanged("AudioConfigurationType")
          NotifyPropertyChanged("FullAudioPath")
        End If
      End Set
    End Property
    Private _AudioConfigurationType As NewsSourceAudioBase.AudioSourceTypeEnum = NewsSourceAudioBase.AudioSourceTypeEnum.AudioFiles

    ''' <summary>
    ''' Declared WithEvents so the PropertyChanged handler below follows whichever object is
    ''' assigned; replacing the object moves the subscription to the new one.
    ''' </summary>
    Private WithEvents _TextConfiguration As NewsSourceTextBase
    Public Property TextConfiguration As NewsSourceTextBase
      Get
        Return _TextConfiguration
      End Get
      Set(value As NewsSourceTextBase)
        ' Assigning a different object marks the configuration edited, while the object's own
        ' later changes are only forwarded by the handler below and do not set IsEdited.
        If _TextConfiguration Is Nothing OrElse Not _TextConfiguration.Equals(value) Then
          _TextConfiguration = value
          NotifyEditedPropertyChanged("TextConfiguration")
        End If
      End Set
    End Property

    ''' <summary>
    ''' As with the text source, WithEvents keeps the SubPath handler attached to the current audio
    ''' source object.
    ''' </summary>
    Private WithEvents _AudioConfiguration As NewsSourceAudioBase
    Public Property AudioConfiguration As NewsSourceAudioBase
      Get
        Return _AudioConfiguration
      End Get
      Set(value As NewsSourceAudioBase)
        If _AudioConfiguration Is Nothing OrElse Not _AudioConfiguration.Equals(value) Then
          _AudioConfiguration = value
          NotifyEditedPropertyChanged("AudioConfiguration")
        End If
      End Set
    End Property

    ''' <summary>
    ''' Display name. ReadFromXmlFile falls back to the file name without extension when the name
    ''' element is empty, and renaming does not mark the configuration edited.
    ''' </summary>
    Public Property SourceName As String
      Get
        Return _SourceName
      End Get
      Set(value As String)
        If _SourceName Is Nothing OrElse Not _SourceName.Equals(value) Then
          _SourceName = value
          NotifyPropertyChanged("SourceName")
        End If
      End Set
    End Property
    Private _SourceName As String


    ''' <summary>
    ''' Root location both full paths are built on: a URL-style path for the FTP text types, a drive
    ''' or UNC path for the folder types. Each change, including a change of letter case only,
    ''' rebuilds both full paths at once.
    ''' </summary>
    Public Overridable Property BasePath As String
      Get
        Return _BasePath
      End Get
      Set(value As String)
        If _BasePath Is Nothing OrElse Not _BasePath.Equals(value) Then
          _BasePath = value
          NotifyPropertyChanged("BasePath")
          CreateFullPaths()
        End If
      End Set
    End Property
    Private _BasePath As String


    ''' <summary>
    ''' Derived text location. CreateFullPaths overwrites any value set from outside the next time
    ''' BasePath or a SubPath changes.
    ''' </summary>
    Public Property FullTextPath() As String
      Get
        Return _FullTextPath
      End Get
      Set(ByVal value As String)
        If _FullTextPath Is Nothing OrElse Not _FullTextPath.Equals(value) Then
          _FullTextPath = value
          NotifyPropertyChanged("FullTextPath")
        End If
      End Set
    End Property
    Private _FullTextPath As String


    ''' <summary>
    ''' Derived audio location, set only by CreateFullPaths; like FullTextPath it is empty when
    ''' BasePath does not fit the current text type.
    ''' </summary>
    Public Property FullAudioPath() As String
      Get
        Return _FullAudioPath
      End Get
      Private Set(ByVal value As String)
        If _FullAudioPath Is Nothing OrElse Not _FullAudioPath.Equals(value) Then
          _FullAudioPath = value
          NotifyPropertyChanged("FullAudioPath")
        End If
      End Set
    End Property
    Private _FullAudioPath As String

    Public Property ClearMediaCount As Integer
      Get
        Return _ClearMediaCount
      End Get
      Set(value As Integer)
        If _ClearMediaCount.Equals(value) = False Then
          _ClearMediaCount = value
          NotifyPropertyChanged("ClearMediaCount")
        End If
      End Set
    End Property
    Private _ClearMediaCount As Integer = 10

    ''' <summary>
    ''' Updated as media is captured. Like ClearMediaCount and CreateRemotePreview it is saved to
    ''' the file, but it uses the plain notifier, so a change alone does not mark the configuration
    ''' edited.
    ''' </summary>
    Public Property LastCapturedMediaId As Integer
      Get
        Return _LastCapturedMediaId
      End Get
      Set(value As Integer)
        If _LastCapturedMediaId.Equals(value) = False Then
          _LastCapturedMediaId = value
          NotifyPropertyChanged("LastCapturedMediaId")
        End If
      End Set
    End Property
    Private _LastCapturedMediaId As Integer = 0

    Public Property CreateRemotePreview As Boolean
      Get
        Return _createRemotePreview
      End Get
      Set(value As Boolean)
        If Not _createRemotePreview.Equals(value) Then
          _createRemotePreview = value
          NotifyPropertyChanged("CreateRemotePreview")
        End If
      End Set
    End Property
    Private _createRemotePreview As Boolean

    ''' <summary>
    ''' Pushes the computed pair into the two path properties, each of which raises its own notice
    ''' only when its value actually changes.
    ''' </summary>
    Private Sub CreateFullPaths()
      Dim pts = GetFullPaths()
      FullTextPath = pts.Item1
      FullAudioPath = pts.Item2
    End Sub
    Private Function GetFullPaths() As (String, String)
      Dim textFullPath As String = ""
      Dim audioFullPath As String = ""

      ' A missing source object counts as an empty SubPath, so that path becomes BasePath alone
      ' without a trailing separator.
      Dim textSubPath As String = If(TextConfiguration?.SubPath, "")
      Dim audioSubPath As String = If(AudioConfiguration?.SubPath, "")

      ' reqSeparator is the separator kept in the result and replacementSeparator is the foreign
      ' one converted into it; valid stays False unless BasePath fits the text type, and then both
      ' results stay empty.
      Dim reqSeparator As String = ""
      Dim replacementSeparator As String = ""
      Dim valid As Boolean


      ' Only the text type decides the separator style, even for the audio path; RssFeed and None
      ' match no case, so both paths stay empty for them.
      Select Case TextConfigurationType
        Case NewsSourceTextBase.TextSourceTypeEnum.AudioFtp, NewsSourceTextBase.TextSourceTypeEnum.Ftp
          If Regex.Match(BasePath, "^\w{1,10}://.*").Success Then
            reqSeparator = "/"
            replacementSeparator = "\"
            valid = True
          End If
        Case NewsSourceTextBase.TextSourceTypeEnum.AudioFolder, NewsSourceTextBase.TextSourceTypeEnum.Folder
          ' Upper-case drive-letter paths such as C:\News; the pattern is case-sensitive, so
          ' c:\News does not match and leaves both paths empty.
          If Regex.Match(BasePath, "^[A-Z]:\\.*").Success Then
            reqSeparator = "\"
            replacementSeparator = "/"
            valid = True
          ElseIf Regex.Match(BasePath, "^\\\\.*").Success Then
            reqSeparator = "\"
            replacementSeparator = "/"
            valid = True
          End If
      End Select

      If valid Then
        textFullPath = BasePath
        audioFullPath = BasePath

        ' A separator is added to the base first, so the subpath, whose own leading separator is
        ' removed below, joins with exactly one separator.
        If Not textFullPath.EndsWith(reqSeparator) Then textFullPath &= reqSeparator
        If Not audioFullPath.EndsWith(reqSeparator) Then audioFullPath &= reqSeparator

        'add textSubpath to textFullpath: clean up seps
        textSubPath = textSubPath.Replace(replacementSeparator, reqSeparator)
        ' Runs of two or more separators in the subpath collapse to one. A backslash must be
        ' escaped in the pattern, giving \\{2,}, while / needs no escape. The base is not
        ' collapsed, so the // after an FTP scheme survives.
        If reqSeparator = "\" Then
          textSubPath = Regex.Replace(textSubPath, "\" & reqSeparator & "{2,}", reqSeparator)
        Else
          textSubPath = Regex.Replace(textSubPath, reqSeparator & "{2,}", reqSeparator)
        End If
        ' Drops one leading separator so it does not double the one added to the base. A subpath
        ' that is only a separator is appended as it is and then removed by the trailing trim.
        If textSubPath.StartsWith(reqSeparator) And textSubPath.Length > 1 Then
          textFullPath &= textSubPath.Substring(1)
        Else
          textFullPath &= textSubPath
        End If
        ' Converts foreign separators left in the base as well, then trims one trailing separator;
        ' for example C:\News with text SubPath stories/ becomes C:\News\stories\ and finally
        ' C:\News\stories.
        textFullPath = textFullPath.Replace(replacementSeparator, reqSeparator)
        If textFullPath.EndsWith(reqSeparator) Then textFullPath = textFullPath.Substring(0, textFullPath.Length - 1)

        'add audioSubpath to audioFullpath: clean up seps
        audioSubPath = audioSubPath.Replace(replacementSeparator, reqSeparator)
        ' Same normalisation as for the text subpath, applied to the audio subpath against the
        ' same base and separator, so both paths always share one separator style.
        If reqSeparator = "\" Then
          audioSubPath = Regex.Replace(audioSubPath, "\" & reqSeparator & "{2,}", reqSeparator)
        Else
          audioSubPath = Regex.Replace(audioSubPath, reqSeparator & "{2,}", reqSeparator)
        End If
        If audioSubPath.StartsWith(reqSeparator) And audioSubPath.Length > 1 Then
          audioFullPath &= audioSubPath.Substring(1)
        Else
          audioFullPath &= audioSubPath
        End If
        audioFullPath = audioFullPath.Replace(replacementSeparator, reqSeparator)
        If audioFullPath.EndsWith(reqSeparator) Then audioFullPath = audioFullPath.Substring(0, audioFullPath.Length - 1)

      End If
      ' Both strings are empty when BasePath did not match the pattern for the text type.
      Return (textFullPath, audioFullPath)
    End Function


    ''' <summary>
    ''' Controls whether ToXElement writes the credentials element; when False the stored user name
    ''' and password are left out of the file.
    ''' </summary>
    Public Property RequireCredentials As Boolean
      Get
        Return _RequireCredentials
      End Get
      Set(value As Boolean)
        If _RequireCredentials.Equals(value) = False Then
          _RequireCredentials = value
          NotifyEditedPropertyChanged("RequireCredentials")
        End If
      End Set
    End Property
    Private _RequireCredentials As Boolean

    Public Property Credentials As System.Net.NetworkCredential
      Get
        Return _Credentials
      End Get
      Set(value As System.Net.NetworkCredential)
        If _Credentials Is Nothing OrElse Not _Credentials.Equals(value) Then
          _Credentials = value
          NotifyEditedPropertyChanged("Credentials")
        End If
      End Set
    End Property
    ''' <summary>
    ''' Created up front so ReadFromXmlFile can set UserName and Password on it directly without a
    ''' null check.
    ''' </summary>
    Private _Credentials As New System.Net.NetworkCredential

    Public Property FtpPassiveMode As Boolean
      Get
        Return _FtpPassiveMode
      End Get
      Set(value As Boolean)
        If _FtpPassiveMode.Equals(value) = False Then
          _FtpPassiveMode = value
          NotifyEditedPropertyChanged("FtpPassiveMode")
        End If
      End Set
    End Property
    Private _FtpPassiveMode As Boolean

    Public Property FtpPort As Integer
      Get
        Return _FtpPort
      End Get
      Set(value As Integer)
        If _FtpPort.Equals(value) = False Then
          _FtpPort = value
          NotifyEditedPropertyChanged("FtpPort")
        End If
      End Set
    End Property
    ''' <summary>
    ''' Standard FTP control port; ReadFromXmlFile passes the stored value through ToRange with
    ''' bounds 1 and 65535.
    ''' </summary>
    Private _FtpPort As Integer = 21

    Public ReadOnly Property RequiresFtp As Boolean
      Get
        If String.IsNullOrWhiteSpace(BasePath) Then
          Return False
        Else
          Return TextConfigurationType = NewsSourceTextBase.TextSourceTypeEnum.AudioFtp OrElse
            (TextConfigurationType = NewsSourceTextBase.TextSourceTypeEnum.Ftp AndAlso (BasePath.StartsWith("ftp://", StringComparison.InvariantCultureIgnoreCase) Or BasePath.StartsWith("sftp://", StringComparison.InvariantCultureIgnoreCase)))
        End If
      End Get
    End Property

    Public Property CheckInterval As TimeSpan
      Get
        Return _CheckInterval
      End Get
      Set(value As TimeSpan)
        If _CheckInterval.Equals(value) = False Then
          _CheckInterval = value
          NotifyEditedPropertyChanged("CheckInterval")
        End If
      End Set
    End Property
    Private _CheckInterval As TimeSpan = TimeSpan.FromMinutes(1)

    Public Property PriorityFieldSearchOrder As TextFieldSearchOrderEnum
      Get
        Return _PriorityFieldSearchOrder
      End Get
      Set(value As TextFieldSearchOrderEnum)
        If _PriorityFieldSearchOrder.Equals(value) = False Then
          _PriorityFieldSearchOrder = value
          NotifyEditedPropertyChanged("PriorityFieldSearchOrder")
        End If
      End Set
    End Property
    Private _PriorityFieldSearchOrder As TextFieldSearchOrderEnum = TextFieldSearchOrderEnum.UseDefault

    Public Property DefaultStoryPriority As Integer
      Get
        Return _DefaultStoryPriority
      End Get
      Set(value As Integer)
        If _DefaultStoryPriority.Equals(value) = False Then
          _DefaultStoryPriority = value
          NotifyEditedPropertyChanged("DefaultStoryPriority")
        End If
      End Set
    End Property
    Private _DefaultStoryPriority As Integer = 1

    Public Property DefaultStoryCategory As Integer
      Get
        Return _DefaultStoryCategory
      End Get
      Set(value As Integer)
        If _DefaultStoryCategory.Equals(value) = False Then
          _DefaultStoryCategory = value
          NotifyEditedPropertyChanged("DefaultStoryCategory")
        End If
      End Set
    End Property
    Private _DefaultStoryCategory As Integer = 1

    Public Property DefaultAudioCategory As Integer
      Get
        Return _DefaultAudioCategory
      End Get
      Set(value As Integer)
        If _DefaultAudioCategory.Equals(value) = False Then
          _DefaultAudioCategory = value
          NotifyEditedPropertyChanged("DefaultAudioCategory")
        End If
      End Set
    End Property
    Private _DefaultAudioCategory As Integer = 1

    Public Property AutoAssignAudio As Boolean
      Get
        Return _AutoAssignAudio
      End Get
      Set(value As Boolean)
        If _AutoAssignAudio.Equals(value) = False Then
          _AutoAssignAudio = value
          NotifyEditedPropertyChanged("AutoAssignAudio")
        End If
      End Set
    End Property
    Private _AutoAssignAudio As Boolean

    ''' <summary>
    ''' Ordered list searched by FindPriorityCode, which returns an index into it, so the order of
    ''' entries matters.
    ''' </summary>
    Public Property PriorityCodes As List(Of NewsPriorityCode)
      Get
        Return _PriorityCodes
      End Get
      Set(value As List(Of NewsPriorityCode))
        If _PriorityCodes Is Nothing OrElse Not _PriorityCodes.Equals(value) Then
          _PriorityCodes = value
          NotifyEditedPropertyChanged("PriorityCodes")
        End If
      End Set
    End Property
    Private _PriorityCodes As New List(Of NewsPriorityCode)

    Public Property TextFormat As TextSourceFormatEnum
      Get
        Return _TextFormat
      End Get
      Set(value As TextSourceFormatEnum)
        If _TextFormat.Equals(value) = False Then
          _TextFormat = value
          NotifyEditedPropertyChanged("TextFormat")
        End If
      End Set
    End Property
    Private _TextFormat As TextSourceFormatEnum = TextSourceFormatEnum.Plain

    Public Property DefaultCut() As String
      Get
        Return _DefaultCut
      End Get
      Set(ByVal value As String)
        If _DefaultCut Is Nothing OrElse Not _DefaultCut.Equals(value) Then
          _DefaultCut = value
          NotifyEditedPropertyChanged("DefaultCut")
        End If
      End Set
    End Property
    Private _DefaultCut As String

    Public Property MinimumStorySize As Integer
      Get
        Return _MinimumStorySize
      End Get
      Set(value As Integer)
        If _MinimumStorySize.Equals(value) = False Then
          _MinimumStorySize = value
          NotifyEditedPropertyChanged("MinimumStorySize")
        End If
      End Set
    End Property
    Private _MinimumStorySize As Integer = 2

    Public Property ForceNormalFont() As Boolean
      Get
        Return _ForceNormalFont
      End Get
      Set(ByVal value As Boolean)
        If _ForceNormalFont.Equals(value) = False Then
          _ForceNormalFont = value
          NotifyEditedPropertyChanged("ForceNormalFont")
        End If
      End Set
    End Property
    Private _ForceNormalFont As Boolean

    ''' <summary>
    ''' WithEvents and initialised with an empty modifier, so ToXElement has one to write before any
    ''' file is read; its change notices are forwarded by the handler below.
    ''' </summary>
    Private WithEvents _ModStoryTitle As New TextFieldModifier
    Public Property ModStoryTitle As TextFieldModifier
      Get
        Return _ModStoryTitle
      End Get
      Set(value As TextFieldModifier)
        If _ModStoryTitle Is Nothing OrElse Not _ModStoryTitle.Equals(value) Then
          _ModStoryTitle = value
          NotifyEditedPropertyChanged("ModStoryTitle")
        End If
      End Set
    End Property

    Private WithEvents _ModAuthor As New TextFieldModifier
    Public Property ModAuthor As TextFieldModifier
      Get
        Return _ModAuthor
      End Get
      Set(value As TextFieldModifier)
        If _ModAuthor Is Nothing OrElse Not _ModAuthor.Equals(value) Then
          _ModAuthor = value
          NotifyEditedPropertyChanged("ModAuthor")
        End If
      End Set
    End Property


#End Region

    ''' <summary>
    ''' Returns False when the file does not exist or XML reading fails, and only names ending in
    ''' .xml, in any case, are parsed. The file name is stored only when the method returns True.
    ''' </summary>
    Public Function Read(filename As String) As Boolean
      If CheckFileExists(filename) = False Then
        Return False
      End If

      If filename.ToLower.EndsWith(".ini") Then
      ElseIf filename.ToLower.EndsWith(".xml") Then
        If IsSuccess(ReadFromXmlFile(filename)) = False Then Return False
      End If

      _configFilename = filename

      Return True
    End Function

    ''' <summary>
    ''' Cap on each processed-reference list. Adding trims a list below this size, and loading trims
    ''' it to half, 250000, which leaves room to grow before the next full rewrite.
    ''' </summary>
    Private Const MAX_DSL_DAL_SIZE As Integer = 500000

#Region " Read/ Save XML"

    ''' <summary>
    ''' Assigns each setting through its property, so notices fire and IsEdited is set along the
    ''' way; IsEdited is cleared only after everything succeeds. Any exception ends in the Catch and
    ''' returns a failed result, and properties already assigned keep their new values.
    ''' </summary>
    Private Function ReadFromXmlFile(filename As String) As BooleanResult
      Debug.EnterMethod()
      Try

        ' Element returns Nothing for an absent name, so a file without newsSource or
        ' configuration fails on the next member access and is reported through the Catch.
        Dim cfg As XElement = XDocument.Load(filename).Element("newsSource").Element("configuration")
        Dim Value As String

        'overall
        Value = XmlFn.ReadSettingFromXml(cfg, "name", "")
        ' Value > "" is True for any non-empty text, so an empty or absent name falls back to the
        ' file name; for example Sources\Wire.xml gives Wire.
        SourceName = If(Value > "", Value, Path.GetFileNameWithoutExtension(filename))

        ' Assigning BasePath here rebuilds the paths before the text and audio sources exist,
        ' which is why CreateFullPaths runs again once the sources are set.
        BasePath = XmlFn.ReadSettingFromXml(cfg, "basePath", "")

        ' These defaults apply to absent elements and do not all equal the field initializers:
        ' autoAssignAudio defaults to True here against False, and the story and audio categories
        ' to 0 against 1.
        AutoAssignAudio = XmlFn.ReadSettingFromXml(Of Boolean)(cfg, "autoAssignAudio", True)
        DefaultStoryCategory = XmlFn.ReadSettingFromXml(Of Integer)(cfg, "defaultStoryCategory", 0)
        DefaultStoryPriority = XmlFn.ReadSettingFromXml(Of Integer)(cfg, "defaultStoryPriority", 1)
        DefaultAudioCategory = XmlFn.ReadSettingFromXml(Of Integer)(cfg, "defaultAudioCategory", 0)
        DefaultCut = XmlFn.ReadSettingFromXml(cfg, "defaultCut", "")
        MinimumStorySize = XmlFn.ReadSettingFromXml(Of Integer)(cfg, "minimumStorySize", 2)
        ForceNormalFont = XmlFn.ReadSettingFromXml(Of Boolean)(cfg, "forceNormalFont", False)

        'ftp
        FtpPassiveMode = XmlFn.ReadSettingFromXml(Of Boolean)(cfg, "ftpPassiveMode", False)
        FtpPort = ToRange(XmlFn.ReadSettingFromXml(Of Integer)(cfg, "ftpPort", 21), 1, 65535)

        CheckInterval = XmlFn.ReadSettingFromXml(Of TimeSpan)(cfg, "checkInterval", TimeSpan.FromMinutes(1))

        'files
        RequireCredentials = XmlFn.ReadSettingFromXml(Of Boolean)(cfg, "requireCredentials", False)

        PriorityFieldSearchOrder = XmlFn.ReadSettingFromXml(Of TextFieldSearchOrderEnum)(cfg, "priorityFieldSearchOrder", TextFieldSearchOrderEnum.UseDefault)
        TextFormat = XmlFn.ReadSettingFromXml(Of TextSourceFormatEnum)(cfg, "textFormat", TextSourceFormatEnum.Plain)
        ' The modifier elements are located with XmlFn.ElementAnyNs and parsed into new modifier
        ' objects, which replace the current ones and take over their WithEvents subscription.
        ModStoryTitle = TextFieldModifier.ReadFromXElement(XmlFn.ElementAnyNs(cfg, "modStoryTitle"))
        ModAuthor = TextFieldModifier.ReadFromXElement(XmlFn.ElementAnyNs(cfg, "modAuthor"))

        ClearMediaCount = XmlFn.ReadSettingFromXml(Of Integer)(cfg, "clearMediaCount", 10)
        LastCapturedMediaId = XmlFn.ReadSettingFromXml(Of Integer)(cfg, "lastCapturedMediaId", 0)
        CreateRemotePreview = XmlFn.ReadSettingFromXml(Of Boolean)(cfg, "createRemotePreview", False)

        ' Takes the first credentials element at any depth. The password goes through
        ' CryptoAES.Decrypt with the same constant arguments ToXElement passes to Encrypt, so the
        ' two calls must change together.
        Dim pwElement As XElement = (From ele As XElement In cfg.Descendants Where ele.Name = "credentials").FirstOrDefault
        If pwElement IsNot Nothing Then
          Credentials.UserName = XmlFn.ReadSettingFromXml(pwElement, "username", "")
          Credentials.Password = MyriadDatabaseCore6.CryptoAES.Decrypt(XmlFn.ReadSettingFromXml(pwElement, "passwordAes", ""), "<CRYPTO_PASSWORD>", "<CRYPTO_SALT>", "<CRYPTO_IV>")
        End If

        ' Entries for which CategoryCode.ReadFromXElement returns Nothing are dropped, and the new
        ' list replaces the current one whole.
        Dim categoryCodeElements As IEnumerable(Of XElement) = cfg.Descendants("categoryCodes").Descendants("categoryCode")
        Dim lst As New List(Of CategoryCode)
        For Each itm In categoryCodeElements
          Dim cc As CategoryCode = CategoryCode.ReadFromXElement(itm)
          If cc IsNot Nothing Then lst.Add(cc)
        Next
        CategoryCodes = lst

        ' Priority codes keep their file order, which is the index order FindPriorityCode reports.
        Dim priorityCodeElements As IEnumerable(Of XElement) = cfg.Descendants("priorityCodes").Descendants("priorityCode")
        Dim l As New List(Of NewsPriorityCode)
        For Each itm In priorityCodeElements
          Dim pc As NewsPriorityCode = ReadNewsPriorityCodeFromXElement(itm)
          If pc IsNot Nothing Then l.Add(pc)
        Next
        PriorityCodes = l

        Dim audioType As NewsSourceAudioBase.AudioSourceTypeEnum = NewsSourceAudioBase.AudioSourceTypeEnum.None
        Dim textType As NewsSourceTextBase.TextSourceTypeEnum = NewsSourceTextBase.TextSourceTypeEnum.Folder
        Dim textS As NewsSourceTextBase = Nothing
        Dim audioS As NewsSourceAudioBase = Nothing

        ' The type element has to exist, since reading Value on a missing element throws and fails
        ' the read. Folder and Ftp both get TextSourceFiles and RssFeed gets TextSourceRss, while
        ' the audio-only types and None build no text source.
        If [Enum].TryParse(cfg.Element("textConfigurationType").Value, textType) = True Then
          Dim sourceCfg As XElement = cfg.Element("textConfiguration")

          Select Case textType
            Case NewsSourceTextBase.TextSourceTypeEnum.Folder
              textS = New TextSourceFiles
            Case NewsSourceTextBase.TextSourceTypeEnum.Ftp
              textS = New TextSourceFiles
            Case NewsSourceTextBase.TextSourceTypeEnum.RssFeed
              textS = New TextSourceRss
            Case NewsSourceTextBase.TextSourceTypeEnum.AudioFolder
            Case NewsSourceTextBase.TextSourceTypeEnum.AudioFtp
            Case NewsSourceTextBase.TextSourceTypeEnum.None
          End Select

          ' The new source reads its own settings, including SubPath, from textConfiguration when
          ' that element is present; otherwise it keeps its defaults.
          If sourceCfg IsNot Nothing AndAlso textS IsNot Nothing Then textS.ReadFromXElement(sourceCfg)
        End If
        ' A TextSourceFiles is put in when none was built, so after this point TextConfiguration
        ' is set even for AudioFolder, AudioFtp or None.
        If textS Is Nothing Then textS = New TextSourceFiles
        Me.TextConfiguration = textS
        Me.TextConfigurationType = textType

        ' FromStoryLinks gets an AudioSourceStoryLinked. AudioFiles gets AudioSourceFiles only for
        ' the file-based text types, so for example an RssFeed source with AudioFiles ends up with
        ' no audio source.
        If [Enum].TryParse(cfg.Element("audioConfigurationType").Value, audioType) Then
          Dim sourceCfg As XElement = cfg.Element("audioConfiguration")

          Select Case audioType
            Case NewsSourceAudioBase.AudioSourceTypeEnum.FromStoryLinks
              audioS = New AudioSourceStoryLinked
            Case NewsSourceAudioBase.AudioSourceTypeEnum.AudioFiles
              Select Case textType
                Case NewsSourceTextBase.TextSourceTypeEnum.AudioFolder, NewsSourceTextBase.TextSourceTypeEnum.AudioFtp, NewsSourceTextBase.TextSourceTypeEnum.Ftp, NewsSourceTextBase.TextSourceTypeEnum.Folder
                  audioS = New AudioSourceFiles
              End Select
            Case NewsSourceAudioBase.AudioSourceTypeEnum.None
          End Select

          If sourceCfg IsNot Nothing AndAlso audioS IsNot Nothing Then audioS.ReadFromXElement(sourceCfg)
        End If
        ' Keeps type and object consistent: without an object the type becomes None, and
        ' ToXElement then writes no audioConfiguration element.
        If audioS Is Nothing Then audioType = NewsSourceAudioBase.AudioSourceTypeEnum.None
        Me.AudioConfiguration = audioS
        Me.AudioConfigurationType = audioType

      Catch ex As Exception
        ' The message from ReportError and the exception go back in the failed result, and the
        ' Finally still closes the debug method scope.
        Dim errMsg As String = Debug.ReportError("reading the source configuration from the file", ex, True)
        Return New BooleanResult(errMsg, ex)
      Finally
        Debug.ExitMethod()
      End Try


      ' Runs only on success, after the source objects and types are in place, so the paths
      ' reflect the SubPath values just read.
      CreateFullPaths()

      ' Cleared last because the setters above set it to True as they assigned each setting.
      IsEdited = False

      Return BooleanResult.TrueResult
    End Function

    ''' <summary>
    ''' Writes to the Sources folder under NewsSource.NewsDatabase.FileLocations.News, so Wire.xml
    ''' ends up as Sources\Wire.xml there; NewsSource must be set. The newsSource root holding
    ''' configuration is the shape ReadFromXmlFile expects.
    ''' </summary>
    Public Function Save(configFile As String) As BooleanResult
      Debug.EnterMethod()
      Dim rootconfig As New XElement("newsSource") With {.Value = ""}
      Dim config As XElement = rootconfig
      config.Add(Me.ToXElement)

      'config file
      _configFilename = Path.Combine(NewsSource.NewsDatabase.FileLocations.News, "Sources", configFile)
      Try
        File.WriteAllText(_configFilename, config.ToString)
      Catch ex As Exception
        Debug.AppendException(ex)
        ' A failed write leaves the configuration edited and hands the failure to the caller.
        Debug.ExitMethod()
        Return New BooleanResult(ex)
      End Try

      ' Cleared only after the file was written.
      IsEdited = False
      Debug.ExitMethod()
      Return BooleanResult.TrueResult
    End Function
    ''' <summary>
    ''' Serialises each setting into a configuration element in the form ReadFromXmlFile reads back.
    ''' </summary>
    Public Function ToXElement() As XElement
      Dim config As New XElement("configuration") With {.Value = ""}

      With config
        ' The name written comes from NewsSource.Name rather than SourceName, and ReadFromXmlFile
        ' reads it back into SourceName.
        .Add(XmlFn.ToXElement(NewsSource.Name, "name"))
        ' Records the major version of the executing assembly; ReadFromXmlFile does not read it.
        .Add(XmlFn.ToXElement(System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.Major.ToString, "version"))

        ' BasePath and DefaultCut are written as CDATA, so characters such as ampersands or angle
        ' brackets are kept as they are.
        .Add(XmlFn.ToXElementCData(BasePath, "basePath"))
        .Add(XmlFn.ToXElement(AutoAssignAudio, "autoAssignAudio"))
        .Add(XmlFn.ToXElement(DefaultStoryCategory, "defaultStoryCategory"))
        .Add(XmlFn.ToXElement(DefaultStoryPriority, "defaultStoryPriority"))
        .Add(XmlFn.ToXElement(DefaultAudioCategory, "defaultAudioCategory"))
        .Add(XmlFn.ToXElementCData(DefaultCut, "defaultCut"))
        .Add(XmlFn.ToXElement(MinimumStorySize, "minimumStorySize"))
        .Add(XmlFn.ToXElement(ForceNormalFont, "forceNormalFont"))
        .Add(XmlFn.ToXElement(CheckInterval, "checkInterval"))

        'ftp
        .Add(XmlFn.ToXElement(FtpPassiveMode, "ftpPassiveMode"))
        .Add(XmlFn.ToXElement(FtpPort, "ftpPort"))

        .Add(XmlFn.ToXElement(RequireCredentials, "requireCredentials"))

        .Add(XmlFn.ToXElement(PriorityFieldSearchOrder, "priorityFieldSearchOrder"))
        .Add(XmlFn.ToXElement(TextFormat, "textFormat"))
        .Add(ModStoryTitle.ToXElement("modStoryTitle"))
        .Add(ModAuthor.ToXElement("modAuthor"))
        .Add(XmlFn.ToXElement(ClearMediaCount, "clearMediaCount"))
        .Add(XmlFn.ToXElement(LastCapturedMediaId, "lastCapturedMediaId"))
        .Add(XmlFn.ToXElement(CreateRemotePreview, "createRemotePreview"))

        ' Credentials are written only when required, with the password encrypted using the
        ' CryptoAES constants that ReadFromXmlFile uses to decrypt.
        If RequireCredentials Then
          Dim credentialsConfig As New XElement("credentials") With {.Value = ""}
          credentialsConfig.Add(XmlFn.ToXElement(Credentials.UserName, "username"))
          credentialsConfig.Add(XmlFn.ToXElementCData(MyriadDatabaseCore6.CryptoAES.Encrypt(Credentials.Password, "<CRYPTO_PASSWORD>", "<CRYPTO_SALT>", "<CRYPTO_IV>"), "passwordAes"))
          config.Add(credentialsConfig)
        End If

        ' Category and priority codes are written in list order, one child per entry, under the
        ' container elements ReadFromXmlFile searches for.
        Dim codesConfig As New XElement("categoryCodes") With {.Value = ""}
        With codesConfig
          For Each c As CategoryCode In CategoryCodes
            .Add(c.ToXElement("categoryCode"))
          Next
        End With
        .Add(codesConfig)

        Dim priorityCodesConfig As New XElement("priorityCodes") With {.Value = ""}
        With priorityCodesConfig
          For Each p As NewsPriorityCode In PriorityCodes
            .Add(modNewsGeneral.ToXElement(p, "priorityCode"))
          Next
        End With
        .Add(priorityCodesConfig)


        .Add(XmlFn.ToXElement(TextConfigurationType, "textConfigurationType"))
        .Add(XmlFn.ToXElement(AudioConfigurationType, "audioConfigurationType"))

        ' The audio-only text types write no textConfiguration element, so reloading them builds a
        ' default TextSourceFiles.
        If TextConfiguration IsNot Nothing AndAlso
          TextConfigurationType <> NewsSourceTextBase.TextSourceTypeEnum.AudioFolder AndAlso
          TextConfigurationType <> NewsSourceTextBase.TextSourceTypeEnum.AudioFtp Then

          .Add(TextConfiguration.ToXElement)
        End If

        ' No audioConfiguration is written for None, which matches ReadFromXmlFile building no
        ' audio source for that type.
        If AudioConfiguration IsNot Nothing AndAlso
          AudioConfigurationType <> NewsSourceAudioBase.AudioSourceTypeEnum.None Then

          .Add(AudioConfiguration.ToXElement)
        End If
      End With

      Return config
    End Function

#End Region

    ''' <summary>
    ''' Replaced whole by ReadFromXmlFile; changing the list's items in place raises no notice and
    ''' does not set IsEdited.
    ''' </summary>
    Public Property CategoryCodes As List(Of CategoryCode)
      Get
        Return _CategoryCodes
      End Get
      Set(value As List(Of CategoryCode))
        If _CategoryCodes Is Nothing OrElse Not _CategoryCodes.Equals(value) Then
          _CategoryCodes = value
          NotifyEditedPropertyChanged("CategoryCodes")
        End If
      End Set
    End Property
    Private _CategoryCodes As New List(Of CategoryCode)

    ''' <summary>
    ''' Returns the index of the first priority code whose TextToMatch is non-blank and matches
    ''' source, or 0 when source is empty or nothing matches, so no match and a match on the first
    ''' entry give the same value. Example: codes (blank, URGENT) and source urgent: fire in prefix
    ''' mode skip index 0 and match index 1, returning 1.
    ''' </summary>
    Public Function FindPriorityCode(source As String, AnywhereInSource As Boolean) As Integer
      FindPriorityCode = 0
      If source = "" Then Exit Function
      Dim idx As Integer
      For idx = 0 To _PriorityCodes.Count - 1
        If Trim(_PriorityCodes(idx).TextToMatch) > "" Then
          If AnywhereInSource Then
            ' InStr with CompareMethod.Text ignores case and returns 0 when the code text is not
            ' found anywhere in source.
            If InStr(1, source, _PriorityCodes(idx).TextToMatch, CompareMethod.Text) = 0 Then Continue For
            FindPriorityCode = idx
            Exit Function
          Else
            ' Left cuts source to the code's length, or keeps all of it when shorter, and both
            ' sides are upper-cased so the prefix compare ignores case.
            If UCase(Left(source, Len(_PriorityCodes(idx).TextToMatch))) = UCase(_PriorityCodes(idx).TextToMatch) Then
              FindPriorityCode = idx
              Exit Function
            End If
          End If
        End If
      Next
    End Function


    ''' <summary>
    ''' A SubPath change on the audio source rebuilds both full paths before the notice is
    ''' forwarded. Notices are re-raised with the child as sender, and forwarded notices do not set
    ''' IsEdited.
    ''' </summary>
    Private Sub _AudioConfiguration_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _AudioConfiguration.PropertyChanged
      Select Case e.PropertyName
        Case "SubPath"
          CreateFullPaths()
      End Select
      RaiseEvent PropertyChanged(sender, e)
    End Sub

    ''' <summary>
    ''' Same handling for the text source: a SubPath change rebuilds both paths, then the notice is
    ''' forwarded with the child as sender.
    ''' </summary>
    Private Sub _TextConfiguration_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _TextConfiguration.PropertyChanged
      Select Case e.PropertyName
        Case "SubPath"
          CreateFullPaths()
      End Select
      RaiseEvent PropertyChanged(sender, e)
    End Sub

    ''' <summary>
    ''' Modifier changes are only forwarded; they neither rebuild paths nor set IsEdited.
    ''' </summary>
    Private Sub _ModStoryTitle_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _ModStoryTitle.PropertyChanged
      RaiseEvent PropertyChanged(sender, e)
    End Sub
    Private Sub _ModAuthor_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _ModAuthor.PropertyChanged
      RaiseEvent PropertyChanged(sender, e)
    End Sub


#Region " Processed Audio and stories "

    ''' <summary>
    ''' In-memory copy of the processed-audio file, one normalised reference per line; the list
    ''' object is the lock for adds, lookups and clears.
    ''' </summary>
    Private _ProcessedAudio As New List(Of String)
    Private _ProcessedAudioFileName As String

    ''' <summary>
    ''' Binds the list to filepath and reloads it without taking the lock, replacing the list
    ''' object. A missing or unreadable file leaves the list empty. Above 250000 entries the oldest,
    ''' at the front, are removed and the file is rewritten with what remains.
    ''' </summary>
    Friend Sub LoadProcessedAudioList(filepath As String)
      _ProcessedAudioFileName = filepath

      _ProcessedAudio = New List(Of String)
      Dim purgeNeeded As Boolean
      Try
        _ProcessedAudio.AddRange(File.ReadAllLines(_ProcessedAudioFileName))
      Catch ex As Exception

      End Try
      ' MAX_DSL_DAL_SIZE / 2 compares as 250000, so 260000 loaded lines lose their first 10000.
      While _ProcessedAudio.Count > MAX_DSL_DAL_SIZE / 2
        purgeNeeded = True
        _ProcessedAudio.RemoveAt(0)
      End While
      If purgeNeeded Then
        Try
          File.WriteAllText(_ProcessedAudioFileName, Join(_ProcessedAudio.ToArray, Environment.NewLine) & Environment.NewLine)
        Catch ex As Exception
        End Try
      End If
    End Sub
    ''' <summary>
    ''' Removes line breaks and trims the reference, skips it if already stored in any letter case,
    ''' then adds it. When the count reaches 500000 the oldest entries are removed until 499999
    ''' remain and the whole file is rewritten; otherwise one line is appended. A failed write is
    ''' logged as a warning and the in-memory add stands.
    ''' </summary>
    Public Sub AddAudioToProcessedList(Reference As String)
      Reference = Reference.Replace(vbCrLf, vbLf).Replace(vbLf, "").Trim
      If AlreadyProcessedAudio(Reference) = True Then Exit Sub
      SyncLock _ProcessedAudio
        Debug.EnterMethod("Reference: " & Reference)
        _ProcessedAudio.Add(Reference)

        Dim purgeNeeded As Boolean
        While _ProcessedAudio.Count >= MAX_DSL_DAL_SIZE
          purgeNeeded = True
          _ProcessedAudio.RemoveAt(0)
        End While

        Try
          If purgeNeeded Then
            File.WriteAllText(_ProcessedAudioFileName, Join(_ProcessedAudio.ToArray, Environment.NewLine) & Environment.NewLine)
          Else
            File.AppendAllLines(_ProcessedAudioFileName, {Reference})
          End If
        Catch ex As Exception
          Debug.Append(DebugMode.Warning, String.Format("Error writing reference '{0}' to processed audio file: {1}", Reference, ex.Message))
        End Try

        Debug.ExitMethod()
      End SyncLock
    End Sub
    ''' <summary>
    ''' Uses the same normalisation as AddAudioToProcessedList, so a reference with embedded line
    ''' breaks or padding still finds its stored form; the comparison ignores case.
    ''' </summary>
    Public Function AlreadyProcessedAudio(Reference As String) As Boolean
      Reference = Reference.Replace(vbCrLf, vbLf).Replace(vbLf, "").Trim
      SyncLock _ProcessedAudio
        Return _ProcessedAudio.Contains(Reference, StringComparer.InvariantCultureIgnoreCase)
      End SyncLock
    End Function
    ''' <summary>
    ''' Empties the list and deletes its file through GeneralEx.DFSDelete, ignoring delete errors;
    ''' the file name stays bound, so the next append starts a new file.
    ''' </summary>
    Public Sub ClearProcessedAudioList()
      SyncLock _ProcessedAudio
        _ProcessedAudio.Clear()
        Try : GeneralEx.DFSDelete(_ProcessedAudioFileName) : Catch ex As Exception : End Try
      End SyncLock
    End Sub
    Public ReadOnly Property ProcessedAudioListFileName As String
      Get
        Return _ProcessedAudioFileName
      End Get
    End Property


    ''' <summary>
    ''' Story counterpart of the processed-audio list, with the same file format, size limits and
    ''' locking.
    ''' </summary>
    Private _ProcessedStories As New List(Of String)
    Private _ProcessedStoryFileName As String
    ''' <summary>
    ''' Same load rules as LoadProcessedAudioList: a missing file gives an empty list, and more than
    ''' 250000 lines are cut from the front to 250000 and written back.
    ''' </summary>
    Friend Sub LoadProcessedStoryList(filepath As String)
      _ProcessedStoryFileName = filepath

      _ProcessedStories = New List(Of String)
      Dim purgeNeeded As Boolean
      Try
        _ProcessedStories.AddRange(File.ReadAllLines(_ProcessedStoryFileName))
      Catch ex As Exception
      End Try
      If _ProcessedStories.Count > MAX_DSL_DAL_SIZE / 2 Then
        purgeNeeded = True
        While _ProcessedStories.Count > MAX_DSL_DAL_SIZE / 2
          _ProcessedStories.RemoveAt(0)
        End While
      End If
      If purgeNeeded Then
        Try
          File.WriteAllText(_ProcessedStoryFileName, Join(_ProcessedStories.ToArray, Environment.NewLine) & Environment.NewLine)
        Catch ex As Exception
        End Try
      End If
    End Sub
    ''' <summary>
    ''' Same normalise, skip-duplicate, cap-and-rewrite or append steps as AddAudioToProcessedList,
    ''' applied to the story list and its file.
    ''' </summary>
    Public Sub AddStoryToProcessedList(Reference As String)
      Reference = Reference.Replace(vbCrLf, vbLf).Replace(vbLf, "").Trim
      If AlreadyProcessedStory(Reference) = True Then Exit Sub
      SyncLock _ProcessedStories
        Debug.EnterMethod("Reference: " & Reference)
        _ProcessedStories.Add(Reference)
        Dim purgeNeeded As Boolean
        While _ProcessedStories.Count >= MAX_DSL_DAL_SIZE
          purgeNeeded = True
          _ProcessedStories.RemoveAt(0)
        End While

        Try
          If purgeNeeded Then
            File.WriteAllText(_ProcessedStoryFileName, Join(_ProcessedStories.ToArray, Environment.NewLine) & Environment.NewLine)
          Else
            File.AppendAllLines(_ProcessedStoryFileName, {Reference})
          End If
        Catch ex As Exception
          Debug.Append(DebugMode.Warning, String.Format("Error writing reference '{0}' to processed audio file: {1}", Reference, ex.Message))
        End Try

        Debug.ExitMethod()
      End SyncLock
    End Sub
    ''' <summary>
    ''' Line breaks are removed and the reference trimmed before a lookup that ignores case,
    ''' matching how references are stored.
    ''' </summary>
    Public Function AlreadyProcessedStory(Reference As String) As Boolean
      Reference = Reference.Replace(vbCrLf, vbLf).Replace(vbLf, "").Trim
      SyncLock _ProcessedStories
        Return _ProcessedStories.Contains(Reference, StringComparer.InvariantCultureIgnoreCase)
      End SyncLock
    End Function
    ''' <summary>
    ''' Clears the stories in memory and deletes the story file, ignoring delete errors.
    ''' </summary>
    Public Sub ClearProcessedStoryList()
      SyncLock _ProcessedStories
        _ProcessedStories.Clear()
        Try : GeneralEx.DFSDelete(_ProcessedStoryFileName) : Catch ex As Exception : End Try
      End SyncLock
    End Sub
    Public ReadOnly Property ProcessedStoryListFilename As String
      Get
        Return _ProcessedStoryFileName
      End Get
    End Property


#End Region


  End Class

End Namespace
