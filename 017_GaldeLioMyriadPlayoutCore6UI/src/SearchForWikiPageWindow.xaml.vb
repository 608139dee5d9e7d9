' A dialog that searches Wikipedia for an artist and lets the user pick one article, leaving its
' page name in WikipediaPage. The first time the window is activated, it searches for the name
' given to the constructor. Each search cancels the one before it through the shared
' _CancelSource, then fetches XML from the configured search URL. It parses the
' SearchSuggestion/Section children into WikipediaResultItemClass items and sets
' WikipediaInfoLevel to NotAvailable, NotFound or Found. A double-click, or OK once WikipediaPage
' is non-blank, closes the dialog with DialogResult True, and every property raises
' PropertyChanged so the bindings refresh.
#Region " Option Statements "

Option Explicit On
Option Strict On
Option Infer Off

#End Region

#Region " Imports "

Imports System.Runtime.Serialization
Imports System.Threading
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Data
Imports System.Windows.Threading
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadDatabaseCore6.SmartInfo
Imports GaldeLio.WebUtilitiesShared
Imports Telerik.Windows.Controls

#End Region

#Region " Search for Wikipedia page window "

Friend Class SearchForWikiPageWindow
  Implements System.ComponentModel.INotifyPropertyChanged

#Region " Property Changed Notifications "

  Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
  Protected Friend Sub NotifyPropertyChanged(propName As String)
    RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
  End Sub

#End Region

  ''' <summary>
  ''' Receives a tracking event for each search and the user's OK or Cancel outcome.
  ''' </summary>
  Private ReadOnly _WindowWatcher As New WindowWatcher(Me)
  Private _MyriadDatabase As MyriadDatabase
  Private _ArtistName As String
  Public Property ArtistName As String
    Get
      Return _ArtistName
    End Get
    Set(value As String)
      ' The value is assigned and the change notified whenever the field is Nothing, even if the
      ' new value is also Nothing.
      If _ArtistName Is Nothing OrElse Not _ArtistName.Equals(value) Then
        _ArtistName = value
        NotifyPropertyChanged("ArtistName")
      End If
    End Set
  End Property

#Region " Search for song "

  ''' <summary>
  ''' Starts at Waiting and stays there until the first search finishes.
  ''' </summary>
  Private _WikipediaInfoLevel As SmartInfoItem.InformationLevelEnum = SmartInfoItem.InformationLevelEnum.Waiting
  <DataMember(EmitDefaultValue:=False)>
  Public Property WikipediaInfoLevel As SmartInfoItem.InformationLevelEnum
    Get
      Return _WikipediaInfoLevel
    End Get
    Set(value As SmartInfoItem.InformationLevelEnum)
      If Not _WikipediaInfoLevel.Equals(value) Then
        _WikipediaInfoLevel = value
        NotifyPropertyChanged("WikipediaInfoLevel")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Holds the chosen page name relative to the article base URL, not a full URL, and OK refuses to
  ''' close while it is blank.
  ''' </summary>
  Private _WikipediaPage As String
  <DataMember(EmitDefaultValue:=False)>
  Public Property WikipediaPage As String
    Get
      Return _WikipediaPage
    End Get
    Set(value As String)
      If _WikipediaPage Is Nothing OrElse Not _WikipediaPage.Equals(value) Then
        _WikipediaPage = value
        NotifyPropertyChanged("WikipediaPage")
      End If
    End Set
  End Property

  Private _WikipediaSearchResults As ObjectModel.ObservableCollection(Of WikipediaResultItemClass)
  <DataMember(EmitDefaultValue:=False)>
  Public Property WikipediaSearchResults As ObjectModel.ObservableCollection(Of WikipediaResultItemClass)
    Get
      Return _WikipediaSearchResults
    End Get
    Set(value As ObjectModel.ObservableCollection(Of WikipediaResultItemClass))
      ' ObservableCollection does not override Equals, so this is a reference comparison and every
      ' new collection raises a notification.
      If _WikipediaSearchResults Is Nothing OrElse Not _WikipediaSearchResults.Equals(value) Then
        _WikipediaSearchResults = value
        NotifyPropertyChanged("WikipediaSearchResults")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Shared by every search so that a new search can cancel the request still in flight.
  ''' </summary>
  Private _CancelSource As CancellationTokenSource
  Private _SearchForArtistCommand As New Prism.Commands.DelegateCommand(AddressOf SearchForArtist)
  Public ReadOnly Property SearchForArtistCommand As Prism.Commands.DelegateCommand
    Get
      Return _SearchForArtistCommand
    End Get
  End Property
  Private Sub SearchForArtist()
    _WindowWatcher.TrackEvent("SearchWikipediaForUser", GetPropertiesFromPairsArray("artistName", ArtistName), Nothing)
    ' The old source is cancelled before it is replaced, so an older, slower response exits early
    ' instead of overwriting newer results.
    _CancelSource?.Cancel()
    _CancelSource = New CancellationTokenSource
    SearchWikipediaForArtistAsync(_CancelSource.Token, False)
  End Sub

  ''' <summary>
  ''' The results are cleared first so the list empties while the request runs, and an empty artist
  ''' name reports NotAvailable without sending any request.
  ''' </summary>
  Private Async Sub SearchWikipediaForArtistAsync(ct As CancellationToken, silentMode As Boolean)
    WikipediaSearchResults = Nothing
    ' VB string equality treats Nothing as "", so a Nothing artist name also takes this branch.
    If ArtistName = "" Then
      WikipediaInfoLevel = SmartInfoItem.InformationLevelEnum.NotAvailable
      Exit Sub
    End If

    ' The request URL is the configured search URL followed by the URL-encoded name, so "Foo Bar"
    ' is appended as "Foo+Bar".
    Dim searchUrl As String = _MyriadDatabase.DatabaseSettings.InternetServices.Urls(DatabaseSettings.InternetServicesSettings.UrlsEnum.WikipediaArtistSearch).Url & Net.WebUtility.UrlEncode(ArtistName)
    Dim wikiUrlPrefix As String = _MyriadDatabase.DatabaseSettings.InternetServices.Urls(DatabaseSettings.InternetServicesSettings.UrlsEnum.WikipediaArticleBaseUrl).Url
    ' The await resumes on the dispatcher context it started on, so the property sets that follow
    ' update the bindings on the UI thread.
    Dim result As String = Await GetURLContentsAsStringAsync(searchUrl, ct)

    ' A cancelled search leaves the state to the search that replaced it.
    If ct.IsCancellationRequested Then Exit Sub
    ' An empty response is reported as NotFound.
    If result = "" Then
      WikipediaInfoLevel = SmartInfoItem.InformationLevelEnum.NotFound
    Else
      ' Any exception while parsing reports NotFound and leaves the results Nothing.
      Try
        Dim doc As XDocument = XDocument.Parse(result)
        ' The root name is compared without namespace and case-insensitively, and any other root
        ' counts as NotFound.
        If Not doc.Root.Name.LocalName.Equals("SearchSuggestion", StringComparison.InvariantCultureIgnoreCase) Then
          WikipediaInfoLevel = SmartInfoItem.InformationLevelEnum.NotFound
          Exit Sub
        End If

        ' Each child of the Section element is one search result, and an empty Section reports
        ' NotFound.
        Dim sectionElements As List(Of XElement) = XmlFn.ElementAnyNs(doc.Root, "Section").Elements().ToList()
        If sectionElements.Count <= 0 Then
          WikipediaInfoLevel = SmartInfoItem.InformationLevelEnum.NotFound
          Exit Sub
        End If

        Dim results As New ObjectModel.ObservableCollection(Of WikipediaResultItemClass)
        For Each resultElement As XElement In sectionElements
          Dim item As New WikipediaResultItemClass
          With item
            Dim descriptionElement As XElement = XmlFn.ElementAnyNs(resultElement, "Description")
            If descriptionElement IsNot Nothing Then
              .Description = descriptionElement.Value
            End If

            Dim textElement As XElement = XmlFn.ElementAnyNs(resultElement, "Text")
            If textElement IsNot Nothing Then
              .Text = textElement.Value
            End If

            Dim urlElement As XElement = XmlFn.ElementAnyNs(resultElement, "Url")
            If urlElement?.Value IsNot Nothing Then
              ' With prefix P and a Url of P & "Some_Artist", the page name is "Some_Artist".
              ' Otherwise GetFileName keeps the text after the last slash, and "> ''" is true only
              ' for a non-empty prefix.
              If wikiUrlPrefix > "" AndAlso urlElement.Value.StartsWith(wikiUrlPrefix, StringComparison.InvariantCultureIgnoreCase) Then
                Try
                  .Url = urlElement.Value.Substring(wikiUrlPrefix.Length)
                Catch ex As Exception
                End Try
              Else
                .Url = IO.Path.GetFileName(urlElement.Value)
              End If
            End If

            Dim imageElement As XElement = XmlFn.ElementAnyNs(resultElement, "Image")
            If imageElement IsNot Nothing Then
              ' The image comes from the Image element's "source" attribute, and an Image element
              ' without one leaves Image unset.
              Dim sourceAttribute As XAttribute = imageElement.Attributes("source").FirstOrDefault()
              If sourceAttribute IsNot Nothing Then
                .Image = sourceAttribute.Value
              End If
            End If
          End With
          results.Add(item)
        Next

        ' The results are assigned before the level switches to Found, so bindings keyed on Found
        ' already see the list.
        WikipediaSearchResults = results
        WikipediaInfoLevel = SmartInfoItem.InformationLevelEnum.Found
      Catch ex As Exception
        WikipediaInfoLevel = SmartInfoItem.InformationLevelEnum.NotFound
      End Try
    End If
  End Sub

  ''' <summary>
  ''' Runs after a binding updates the list, scrolling it back to the top so a new result set starts
  ''' at its first item.
  ''' </summary>
  Private Sub ListBox_OnTargetUpdated(sender As Object, e As DataTransferEventArgs)
    Dim lb As ListBox = TryCast(sender, ListBox)
    If lb IsNot Nothing Then
      If lb.Items.Count > 0 Then
        lb.ScrollIntoView(lb.Items(0))
      End If
    End If
  End Sub

  Private Sub WikipediaItem_MouseDoubleClick(sender As Object, e As Input.MouseButtonEventArgs)
    Dim Item As WikipediaResultItemClass = TryCast(TryCast(sender, ListBoxItem).DataContext, WikipediaResultItemClass)
    If Item IsNot Nothing Then
      ' A double-click closes the dialog directly, skipping OK's blank check and the UserClickedOk
      ' tracking call.
      WikipediaPage = Item.Url
      DialogResult = True
    End If
  End Sub

  ''' <summary>
  ''' Opens the result's page (its page name after the article base URL) in the browser.
  ''' </summary>
  Private Sub ViewWikipediaPage_Click(sender As Object, e As RoutedEventArgs)
    Dim Item As WikipediaResultItemClass = TryCast(TryCast(sender, FrameworkElement)?.DataContext, WikipediaResultItemClass)
    If Item Is Nothing Then Return
    ' The browser URL is the article base URL with the stored page name appended, for example base
    ' & "Some_Artist".
    Process.Start(_MyriadDatabase.DatabaseSettings.InternetServices.Urls(DatabaseSettings.InternetServicesSettings.UrlsEnum.WikipediaArticleBaseUrl).Url & Item.Url)
  End Sub

#End Region

  Private Sub ArtistNameTextBox_PreviewKeyDown(sender As Object, e As Input.KeyEventArgs) Handles ArtistNameTextBox.PreviewKeyDown
    ' Handling the key in the preview stage stops Enter from also reaching the text box's normal
    ' KeyDown handling.
    If e.Key = Input.Key.Enter Or e.Key = Input.Key.Return Then
      e.Handled = True
      SearchForArtist()
    End If
  End Sub

  Private Sub OkButton_Click(sender As Object, e As RoutedEventArgs) Handles OkButton.Click
    ' report if user did not enter any wikipedia pages..
    If String.IsNullOrWhiteSpace(WikipediaPage) Then
      ' The message depends on whether there was nothing to pick or the user simply did not pick
      ' anything.
      If WikipediaSearchResults Is Nothing OrElse WikipediaSearchResults.Count = 0 Then
        MessageBox.Show(My.Resources.PlayoutStringResources.ThereAreNoWikipediaPagesListedTryEnteringDifferentSearchTermAndClickingSearchButtonText, ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
      Else
        MessageBox.Show(My.Resources.PlayoutStringResources.YouMustSelectCorrectWikipediaPageToUseText, ___BRGeneral.GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
      End If
      Exit Sub
    End If

    _WindowWatcher.UserClickedOk()
    DialogResult = True
  End Sub

  Private Sub CancelButton_Click(sender As Object, e As RoutedEventArgs) Handles CancelButton.Click
    _WindowWatcher.UserClickedCancel()
  End Sub

  Private Sub New()

    ' This call is required by the designer.
    InitializeComponent()

    ' Add any initialization after the InitializeComponent() call.

  End Sub

  ''' <summary>
  ''' The database is required because every search reads its URLs from the database settings.
  ''' </summary>
  Friend Sub New(database As MyriadDatabase, artistName As String)

    ' This call is required by the designer.
    InitializeComponent()

    ' Add any initialization after the InitializeComponent() call.
    _MyriadDatabase = database
    ' This goes through the property so bound controls show the initial name.
    Me.ArtistName = artistName

  End Sub

  ''' <summary>
  ''' Makes the automatic search run only on the first activation, not each time the user returns to
  ''' the window, for example from the browser.
  ''' </summary>
  Private _UsersLoaded As Boolean = False
  Private Sub Window_Activated(sender As Object, e As EventArgs) Handles Me.Activated
    If _WikipediaSearchResults Is Nothing And Not _UsersLoaded Then
      _UsersLoaded = True
      SearchForArtist()
    End If
  End Sub

  Protected Overrides Sub OnSourceInitialized(e As EventArgs)
    ' The background hook is applied only under the dark theme.
    If TelerikMethods.Current.IsDarkTheme() Then
      ' You need a reference to GaldeLio.Common6.UI to use this
      BackgroundColourManager.HookWindowForBackground(Me)
    End If

  End Sub

  Private Sub SearchForWikiPageWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
    HelperWpf.SetFrameworkElementCulture(Me)
    HelperWpf.RemoveWindowControlBoxes(Me)
  End Sub
End Class


#End Region
