' Holds the settings shared by text-based news sources and leaves story fetching to derived
' classes. Each property setter raises PropertyChanged only when the new value differs, and
' changes inside the filename modifier are passed on to this object's listeners. ToXElement writes
' the settings into a textConfiguration element, and ReadFromXElement reads the same element names
' back. When reading, it overwrites only the field entries the constructor already created.
' Derived classes must supply GetNewStoriesAsync and may override the initialise, close and delete
' hooks, whose base versions finish at once without doing anything.
Imports System.ComponentModel
Imports GaldeLio.Common6

Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadNewsDatabaseCore6.Database
Imports System.Text.RegularExpressions
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadNewsDatabaseCore6
Imports GaldeLio.MyriadNewsDatabaseCore6.Processing
Imports System.Threading
Imports System.Net.Sockets
Imports System.Drawing.Configuration
Imports System.Web
Imports HtmlAgilityPack
Imports GaldeLio.MyriadNewsDatabaseCore6.Sources

Namespace MyriadNewsDatabaseCore6.Sources
Public MustInherit Class NewsSourceTextBase
  Implements INotifyPropertyChanged

  Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
  ''' <summary>
  ''' Protected Friend lets derived sources and other code in this assembly raise notifications for
  ''' any property name they choose.
  ''' </summary>
  Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
    RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
  End Sub

  ''' <summary>
  ''' Values are set explicitly and skip 3 and 6, so a new member needs its own explicit number;
  ''' otherwise it takes the previous value plus one. The Description text can be read back through
  ''' reflection.
  ''' </summary>
  Enum TextSourceTypeEnum

    <Description("No capture")>
    None = 0

    <Description("Audio only capture from a local or network folder")>
    AudioFolder = 1

    <Description("Audio only capture from an internet location")>
    AudioFtp = 2

    <Description("Stories in a local or network folder (with optional audio)")>
    Folder = 4

    <Description("Stories from an internet location (with optional audio)")>
    Ftp = 5

    <Description("Stories in RSS feeds")>
    RssFeed = 7

  End Enum

  Protected Property Source As NewsSource
  Protected _cancellationToken As CancellationToken

  Private _NewsDatabase As NewsDatabase
  Public Property NewsDatabase As NewsDatabase
    Get
      Return _NewsDatabase
    End Get
    Set(value As NewsDatabase)
      ' When the backing field is Nothing the setter always assigns and notifies, even if the new
      ' value is also Nothing. Setting Nothing over a non-null value is stored because
      ' Equals(Nothing) is False.
      If _NewsDatabase Is Nothing OrElse Not _NewsDatabase.Equals(value) Then
        _NewsDatabase = value
        NotifyPropertyChanged(NameOf(NewsDatabase))
      End If
    End Set
  End Property

  Private _SubPath As String
  Public Property SubPath As String
    Get
      Return _SubPath
    End Get
    Set(value As String)
      If _SubPath Is Nothing OrElse Not _SubPath.Equals(value) Then
        _SubPath = value
        NotifyPropertyChanged(NameOf(SubPath))
      End If
    End Set
  End Property

  Private _DeleteAfterImport As Boolean
  Public Property DeleteAfterImport As Boolean
    Get
      Return _DeleteAfterImport
    End Get
    Set(value As Boolean)
      If Not _DeleteAfterImport.Equals(value) Then
        _DeleteAfterImport = value
        NotifyPropertyChanged(NameOf(DeleteAfterImport))
      End If
    End Set
  End Property

  ''' <summary>
  ''' The default is 1,048,576 (1024 × 1024). ReadFromXElement uses the same fallback, so a missing
  ''' element restores this value.
  ''' </summary>
  Private _MaximumStorySize As Integer = 1048576
  Public Property MaximumStorySize As Integer
    Get
      Return _MaximumStorySize
    End Get
    Set(value As Integer)
      If Not _MaximumStorySize.Equals(value) Then
        _MaximumStorySize = value
        NotifyPropertyChanged(NameOf(MaximumStorySize))
      End If
    End Set
  End Property

  Private _IncludeFolders As New List(Of String)
  Public Property IncludeFolders As List(Of String)
    Get
      Return _IncludeFolders
    End Get
    Set(value As List(Of String))
      ' List.Equals compares references, so adding to or removing from the current list raises no
      ' notification. Only assigning a different list instance does.
      If _IncludeFolders Is Nothing OrElse Not _IncludeFolders.Equals(value) Then
        _IncludeFolders = value
        NotifyPropertyChanged(NameOf(IncludeFolders))
      End If
    End Set
  End Property

  Private _ExcludeFolders As New List(Of String)
  Public Property ExcludeFolders As List(Of String)
    Get
      Return _ExcludeFolders
    End Get
    Set(value As List(Of String))
      If _ExcludeFolders Is Nothing OrElse Not _ExcludeFolders.Equals(value) Then
        _ExcludeFolders = value
        NotifyPropertyChanged(NameOf(ExcludeFolders))
      End If
    End Set
  End Property

  Private _TextFields As New List(Of TextFieldItem)
  Public Property TextFields As List(Of TextFieldItem)
    Get
      Return _TextFields
    End Get
    Set(value As List(Of TextFieldItem))
      If _TextFields Is Nothing OrElse Not _TextFields.Equals(value) Then
        _TextFields = value
        NotifyPropertyChanged(NameOf(TextFields))
      End If
    End Set
  End Property

  Private _RemoveSections As New List(Of TextFieldItem)
  Public Property RemoveSections As List(Of TextFieldItem)
    Get
      Return _RemoveSections
    End Get
    Set(value As List(Of TextFieldItem))
      If _RemoveSections Is Nothing OrElse Not _RemoveSections.Equals(value) Then
        _RemoveSections = value
        NotifyPropertyChanged(NameOf(RemoveSections))
      End If
    End Set
  End Property

  ''' <summary>
  ''' Fills 13 field entries and exactly 5 remove sections, one per type. ReadFromXElement only
  ''' updates entries it can match by type, so any type missing here can never be loaded from XML.
  ''' </summary>
  Public Sub New()
    'This ensures that there will always be something in the array
    TextFields = New List(Of TextFieldItem) From {
      New TextFieldItem(TextFieldMemberEnum.Header, New TextField),
      New TextFieldItem(TextFieldMemberEnum.Title, New TextField),
      New TextFieldItem(TextFieldMemberEnum.Author, New TextField),
      New TextFieldItem(TextFieldMemberEnum.Destination, New TextField),
      New TextFieldItem(TextFieldMemberEnum.CategoryCode, New TextField),
      New TextFieldItem(TextFieldMemberEnum.PriorityCode, New TextField),
      New TextFieldItem(TextFieldMemberEnum.Cut, New TextField),
      New TextFieldItem(TextFieldMemberEnum.MediaId, New TextField),
      New TextFieldItem(TextFieldMemberEnum.AudioFile, New TextField),
      New TextFieldItem(TextFieldMemberEnum.OutCue, New TextField),
      New TextFieldItem(TextFieldMemberEnum.Body, New TextField With {.SupportsHtml = True, .AllowMissingSuffix = True}),
      New TextFieldItem(TextFieldMemberEnum.Date, New TextField),
      New TextFieldItem(TextFieldMemberEnum.Time, New TextField)
    }

    'Ensure that there are exactly 5 remove sections
    _RemoveSections.Add(New TextFieldItem(TextFieldMemberEnum.Remove1, New TextField With {.SupportsHtml = True}))
    _RemoveSections.Add(New TextFieldItem(TextFieldMemberEnum.Remove2, New TextField With {.SupportsHtml = True}))
    _RemoveSections.Add(New TextFieldItem(TextFieldMemberEnum.Remove3, New TextField With {.SupportsHtml = True}))
    _RemoveSections.Add(New TextFieldItem(TextFieldMemberEnum.Remove4, New TextField With {.SupportsHtml = True}))
    _RemoveSections.Add(New TextFieldItem(TextFieldMemberEnum.Remove5, New TextField With {.SupportsHtml = True}))

  End Sub

  ''' <summary>
  ''' Serialised folder lists are single strings. Field entries and remove sections are written in
  ''' list order as repeated textField and removeSection elements.
  ''' </summary>
  Public Overridable Function ToXElement() As XElement
    Dim el As New XElement("textConfiguration", "")
    With el
      .Add(XmlFn.ToXElementCData(SubPath, "subPath"))
      .Add(ModStoryFileFilename.ToXElement("modStoryFileFilename"))
      .Add(XmlFn.ToXElement(DeleteAfterImport, "deleteAfterImport"))
      .Add(XmlFn.ToXElement(MaximumStorySize, "maximumStorySize"))
      ' Joining with "|" means a folder name that contains "|" is read back as several separate
      ' names.
      .Add(XmlFn.ToXElement(Join(IncludeFolders.ToArray, "|"), "includeFolders"))
      .Add(XmlFn.ToXElement(Join(ExcludeFolders.ToArray, "|"), "excludeFolders"))

      For Each x As TextFieldItem In TextFields
        .Add(x.ToXElement("textField"))
      Next
      For Each x As TextFieldItem In RemoveSections
        .Add(x.ToXElement("removeSection"))
      Next
    End With

    Return el
  End Function
  ''' <summary>
  ''' A Nothing element leaves every setting unchanged. Elements missing from a non-null element
  ''' fall back to the defaults passed to ReadSettingFromXml.
  ''' </summary>
  Public Overridable Sub ReadFromXElement(el As XElement)
    If Not el Is Nothing Then

      SubPath = XmlFn.ReadSettingFromXml(el, "subPath", "")

      ModStoryFileFilename = TextFieldModifier.ReadFromXElement(el.Element("modStoryFileFilename"))

      DeleteAfterImport = XmlFn.ReadSettingFromXml(el, "deleteAfterImport", False)
      MaximumStorySize = XmlFn.ReadSettingFromXml(el, "maximumStorySize", 1048576)

      ' Blank and whitespace-only pieces are dropped and exact duplicates removed. Distinct is
      ' case-sensitive, so "News||news| " gives {"News", "news"}.
      IncludeFolders = Split(XmlFn.ReadSettingFromXml(el, "includeFolders", ""), "|").Where(Function(w) w.Trim.Length > 0).Distinct.ToList
      ExcludeFolders = Split(XmlFn.ReadSettingFromXml(el, "excludeFolders", ""), "|").Where(Function(w) w.Trim.Length > 0).Distinct.ToList

      Dim xml As IEnumerable(Of XElement)
      xml = el.Elements("textField")
      If Not xml Is Nothing Then
        For Each e As XElement In xml
          Dim f As TextFieldItem
          f = TextFieldItem.ReadFromXElement(e)
          If Not f Is Nothing Then
            'Update existing fields
            For Each fld In TextFields
              ' XML entries with a type not already in the list are ignored. If the XML repeats a
              ' type, the last one wins. Types absent from the XML keep their current Field. The
              ' list instance stays the same, so no TextFields notification is raised.
              If fld.Type = f.Type Then
                fld.Field = f.Field
                Exit For
              End If
            Next
          End If
        Next
      End If

      xml = el.Elements("removeSection")
      If Not xml Is Nothing Then
        For Each e As XElement In xml
          Dim f As TextFieldItem
          f = TextFieldItem.ReadFromXElement(e)
          If Not f Is Nothing Then
            'Update existing fields
            For Each fld In RemoveSections
              ' Same matching as for text fields, so the five remove sections stay five whatever
              ' the XML holds.
              If fld.Type = f.Type Then
                fld.Field = f.Field
                Exit For
              End If
            Next
          End If
        Next
      End If
    End If
  End Sub
  ''' <summary>
  ''' Scanning needs an explicit include match. An empty name gives False, and so does a name in the
  ''' exclude list, compared ignoring case. If both lists are empty, the result is also False. With
  ''' Include {"Sport"} and Exclude {}, "sport" gives True and "News" gives False. A non-empty
  ''' exclude list alone allows nothing.
  ''' </summary>
  Public Function CanScanFolder(folderName As String) As Boolean
    Dim ok As Boolean = False
    If folderName <> "" Then
      If ExcludeFolders.Any AndAlso Contains(ExcludeFolders, folderName, StringComparison.InvariantCultureIgnoreCase) Then
        ok = False
      ElseIf IncludeFolders.Any Then
        ok = Contains(IncludeFolders, folderName, StringComparison.InvariantCultureIgnoreCase)
      End If
    End If
    Return ok
  End Function
  ''' <summary>
  ''' Because the field is WithEvents, assigning a new modifier moves the PropertyChanged handler
  ''' from the old object to the new one.
  ''' </summary>
  Private WithEvents _modStoryFileFilename As New TextFieldModifier
  Public Property ModStoryFileFilename As TextFieldModifier
    Get
      Return _modStoryFileFilename
    End Get
    Set(value As TextFieldModifier)
      If _modStoryFileFilename Is Nothing OrElse Not _modStoryFileFilename.Equals(value) Then
        _modStoryFileFilename = value
        NotifyPropertyChanged(NameOf(ModStoryFileFilename))
      End If
    End Set
  End Property

  Private Sub _modStoryFileFilename_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _modStoryFileFilename.PropertyChanged
    ' Forwards the modifier's own event args, so listeners see the modifier's property name rather
    ' than ModStoryFileFilename.
    RaiseEvent PropertyChanged(Me, e)
  End Sub

  ''' <summary>
  ''' The base hooks complete immediately. Derived sources override them when they need setup,
  ''' teardown or per-item deletion.
  ''' </summary>
  Public Overridable Async Function InitialiseAsync(source As NewsSource) As Task
    Await Task.CompletedTask
  End Function
  Public Overridable Async Function CloseAsync() As Task
    Await Task.CompletedTask
  End Function
  Friend Overridable Async Function DeleteSourceItemAsync(path As String) As Task
    Await Task.CompletedTask
  End Function

  ''' <summary>
  ''' Each concrete source returns the stories it finds for the given source and should honour the
  ''' cancellation token.
  ''' </summary>
  Friend MustOverride Function GetNewStoriesAsync(source As NewsSource, cancellationToken As CancellationToken) As Task(Of List(Of NewStoryInfo))
End Class

End Namespace
