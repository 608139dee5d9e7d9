' Holds the audio-capture settings of a news source (a sub-path, folder include and exclude lists,
' allowed file extensions and two text modifiers) and saves them to and loads them from an XML
' element. The backed property setters raise PropertyChanged, and the two modifiers' own change
' events are forwarded through the same event, so a listener also sees edits made inside a
' modifier. CanScanFolder and IsAllowedAudioExtension check candidate folders and files against
' these settings. The async lifecycle methods do nothing here, so derived classes override them to
' do real work.
Imports System.ComponentModel
Imports System.Threading
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.News.Stories
Imports GaldeLio.MyriadNewsDatabaseCore6.Processing

Namespace MyriadNewsDatabaseCore6.Sources
Public MustInherit Class NewsSourceAudioBase
    Implements INotifyPropertyChanged

#Region "Fields and interface"

    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Protected Friend so that derived classes and the assembly can announce changes to their own
    ''' properties through this event.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub


    ''' <summary>
    ''' Values are assigned in order from None = 0, so FromStoryLinks is 1 and AudioFiles is 2.
    ''' </summary>
    Public Enum AudioSourceTypeEnum
        <Description("No audio capture")> None = 0
        <Description("Audio files from links in captured Story text")> FromStoryLinks
        <Description("Audio files")> AudioFiles
    End Enum

    Private _SubPath As String
    ''' <summary>
    ''' WithEvents ties the handlers at the end of the class to whichever instance the property
    ''' setter stores, so the forwarding follows a replaced modifier.
    ''' </summary>
    Private WithEvents _ModAudioFilename As New TextFieldModifier
    Private WithEvents _ModMediaItemTitle As New TextFieldModifier
    ''' <summary>
    ''' Extensions are stored without a leading dot, and the default holds only "mp3" until
    ''' ReadFromXElement replaces the list.
    ''' </summary>
    Private _ImportAudioFilenameExtensions As New List(Of String) From {"mp3"}
    Private _IncludeFolders As New List(Of String)
    Private _ExcludeFolders As New List(Of String)

#End Region

#Region "Properties"

    ''' <summary>
    ''' An auto property, so unlike the others it raises no change notification.
    ''' </summary>
    Protected Property Source As NewsSource

    Public Property SubPath As String
        Get
            Return _SubPath
        End Get
        Set
            If _SubPath Is Nothing OrElse Not _SubPath.Equals(Value) Then
                _SubPath = Value
                NotifyPropertyChanged(NameOf(SubPath))
            End If
        End Set
    End Property

    Public Property ModAudioFilename As TextFieldModifier
        Get
            Return _ModAudioFilename
        End Get
        Set
            If _ModAudioFilename Is Nothing OrElse Not _ModAudioFilename.Equals(Value) Then
                _ModAudioFilename = Value
                NotifyPropertyChanged(NameOf(ModAudioFilename))
            End If
        End Set
    End Property

    Public Property ModMediaItemTitle As TextFieldModifier
        Get
            Return _ModMediaItemTitle
        End Get
        Set
            If _ModMediaItemTitle Is Nothing OrElse Not _ModMediaItemTitle.Equals(Value) Then
                _ModMediaItemTitle = Value
                NotifyPropertyChanged(NameOf(ModMediaItemTitle))
            End If
        End Set
    End Property

    Public Property ImportAudioFilenameExtensions As List(Of String)
        Get
            Return _ImportAudioFilenameExtensions
        End Get
        Set
            ' List(Of T) compares by reference here, so assigning a new list with the same
            ' contents still notifies.
            If _ImportAudioFilenameExtensions Is Nothing OrElse Not _ImportAudioFilenameExtensions.Equals(Value) Then
                _ImportAudioFilenameExtensions = Value
                NotifyPropertyChanged(NameOf(ImportAudioFilenameExtensions))
            End If
        End Set
    End Property

    Public Property IncludeFolders As List(Of String)
        Get
            Return _IncludeFolders
        End Get
        Set
            If _IncludeFolders Is Nothing OrElse Not _IncludeFolders.Equals(Value) Then
                _IncludeFolders = Value
                NotifyPropertyChanged(NameOf(IncludeFolders))
            End If
        End Set
    End Property

    Public Property ExcludeFolders As List(Of String)
        Get
            Return _ExcludeFolders
        End Get
        Set
            If _ExcludeFolders Is Nothing OrElse Not _ExcludeFolders.Equals(Value) Then
                _ExcludeFolders = Value
                NotifyPropertyChanged(NameOf(ExcludeFolders))
            End If
        End Set
    End Property

#End Region

#Region "Load and save"
    Public Overridable Function ToXElement() As XElement
        Dim ele = <audioConfiguration></audioConfiguration>
        ele.Add("") 'to ensure that the EndTag is present
        ele.Add(XmlFn.ToXElementCData(SubPath, "subPath"))

        ' Folder lists are saved as one "|"-joined string, e.g. {"News","Sport"} becomes
        ' "News|Sport", so a name containing "|" splits into two entries when read back.
        ele.Add(XmlFn.ToXElement(Join(IncludeFolders.ToArray, "|"), "includeFolders"))
        ele.Add(XmlFn.ToXElement(Join(ExcludeFolders.ToArray, "|"), "excludeFolders"))
        ele.Add(ModMediaItemTitle.ToXElement("modMediaItemTitle"))
        ele.Add(ModAudioFilename.ToXElement("modAudioFilename"))

        ele.Add(XmlFn.ToXElementCData(Join(ImportAudioFilenameExtensions.ToArray, "|"), "importAudioExtensions"))

        Return ele
    End Function

    Public Overridable Sub ReadFromXElement(el As XElement)
        If el Is Nothing Then Exit Sub
        SubPath = ReadSettingFromXml(el, "subPath", "")
        ' Blank entries are dropped and duplicates removed case-sensitively, e.g. "A||a|A" reads
        ' back as {"A","a"}.
        IncludeFolders = Split(ReadSettingFromXml(el, "includeFolders", ""), "|").Where(Function(w) w.Trim.Length > 0).Distinct.ToList
        ExcludeFolders = Split(ReadSettingFromXml(el, "excludeFolders", ""), "|").Where(Function(w) w.Trim.Length > 0).Distinct.ToList

        ' An empty setting yields an empty list rather than the "mp3" default, after which
        ' IsAllowedAudioExtension rejects every extension.
        ImportAudioFilenameExtensions = Split(ReadSettingFromXml(el, "importAudioExtensions", ""), "|").ToList _
            .Where(Function(s) s.Trim > "").Distinct.ToList

        ' Descendants searches the whole subtree and takes the first element with the name, not
        ' only a direct child.
        ModMediaItemTitle = TextFieldModifier.ReadFromXElement(el.Descendants.Where(
            Function(element) element.Name = "modMediaItemTitle").FirstOrDefault)
        ModAudioFilename = TextFieldModifier.ReadFromXElement(el.Descendants.Where(
            Function(element) element.Name = "modAudioFilename").FirstOrDefault)

    End Sub

#End Region

#Region " Audio filenames and locations"

    ''' <summary>
    ''' The exclude list wins. The include list is consulted only when no exclusions exist, e.g.
    ''' Exclude {"Old"} with Include {"News"} still allows "Sport". Both comparisons ignore case.
    ''' </summary>
    Public Function CanScanFolder(folderName As String) As Boolean
        If folderName = "" Then
            Return False
        ElseIf ExcludeFolders.Any Then
            Return Not Contains(ExcludeFolders, folderName, StringComparison.InvariantCultureIgnoreCase)
        ElseIf IncludeFolders.Any Then
            Return Contains(IncludeFolders, folderName, StringComparison.InvariantCultureIgnoreCase)
        Else
            Return True
        End If
    End Function

    Public Function IsAllowedAudioExtension(FileExtension As String) As Boolean
        Dim isValid As Boolean = False
        ' Adds a missing dot so that "mp3" and ".MP3" both match a stored "mp3" entry.
        If Not FileExtension.StartsWith(".") Then
            FileExtension = "." & FileExtension
        End If
        ' Configured entries are trimmed and prefixed with a dot before a case-insensitive
        ' comparison. The loop stops at the first match.
        For Each allowedExt In ImportAudioFilenameExtensions.Select(Function(e) "." & e.Trim)
            If allowedExt.Equals(FileExtension, StringComparison.InvariantCultureIgnoreCase) Then
                isValid = True
                Exit For
            End If
        Next
        Return isValid
    End Function

#End Region

    ''' <summary>
    ''' The modifier's event args are passed on unchanged, so PropertyName names the modifier's own
    ''' property, not ModAudioFilename.
    ''' </summary>
    Private Sub _ModAudioFilename_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _ModAudioFilename.PropertyChanged
        RaiseEvent PropertyChanged(Me, e)
    End Sub
    Private Sub _ModMediaItemTitle_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _ModMediaItemTitle.PropertyChanged
        RaiseEvent PropertyChanged(Me, e)
    End Sub

#Region "Audio file controls"

    ''' <summary>
    ''' The base version completes at once and does not store the given source in Source.
    ''' </summary>
    Public Overridable Async Function InitialiseAsync(source As NewsSource) As Task
        Await Task.CompletedTask
    End Function

    Public Overridable Async Function CloseAsync() As Task
        Await Task.CompletedTask
    End Function

    ''' <summary>
    ''' The base version leaves the stories untouched and finishes immediately. It observes no
    ''' cancellation, so overrides supply both the work and any response to the token.
    ''' </summary>
    Public Overridable Async Function GetNewAudioFilesAsync( _
            source As NewsSource,
            stories As List(Of Story),
            cancellationToken As CancellationToken) As Task
        Await Task.CompletedTask
    End Function

#End Region

End Class
End Namespace
