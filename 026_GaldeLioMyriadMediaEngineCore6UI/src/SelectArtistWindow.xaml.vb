' Shows a modal dialog where the user picks one artist from a supplied list, then hands the chosen
' name back to the caller. The shared Show function fills in default parameters, then builds and
' displays the window on the application's dispatcher thread. It reads the answer from the same
' parameters object it gave the window. OK sets DialogResult, so Show returns SelectedArtistName;
' Cancel clears that name and closes, so Show returns Nothing. Parameters must be assigned before
' the dialog opens, because the Cancel handler writes through it.
Imports System.ComponentModel
Imports System.Threading
Imports System.Windows
Imports System.Windows.Markup
Imports System.Windows.Controls
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadMediaEngineCore6.UI.My.Resources
Imports Telerik.Windows.Controls

''' <summary>
''' Prompts the user to select a item artist from a list.
''' </summary>
Partial Public Class SelectArtistWindow
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Instantiates the item artists selector.
    ''' </summary>
    ''' <param name="artistInfos">The item artists to choose from.</param>
    Public Sub New(artistInfos As List(Of ArtistInfo))
        InitializeComponent()
        Me.ArtistInfos = artistInfos
    End Sub

#Region "INotifyPropertyChanged support"

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

#End Region

#Region "Public properties"

    Private _ArtistInfos As List(Of ArtistInfo)
    Public Property ArtistInfos As List(Of ArtistInfo)
        Get
            Return _ArtistInfos
        End Get
        Set(value As List(Of ArtistInfo))
            ' Notifies only on a change, compared by List.Equals, which is reference equality, so
            ' a new list holding the same artists still notifies. The first assignment always
            ' notifies because the backing field starts as Nothing.
            If _ArtistInfos Is Nothing OrElse (Not _ArtistInfos.Equals(value)) Then
                _ArtistInfos = value
                NotifyPropertyChanged("ArtistInfos")
            End If
        End Set
    End Property

    Private _Parameters As SelectArtistParams
    Public Property Parameters As SelectArtistParams
        Get
            Return _Parameters
        End Get
        Set(value As SelectArtistParams)
            If _Parameters Is Nothing OrElse (Not _Parameters.Equals(value)) Then
                _Parameters = value
                NotifyPropertyChanged("Parameters")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Carries the dialog's inputs (title, prompt, free-text flag) into the window and carries the
    ''' selected name back out to Show. Show alters the caller's own instance rather than a copy.
    ''' </summary>
    Public Class SelectArtistParams
        Implements INotifyPropertyChanged

        Public Sub New()
            PromptText = MediaResources.PleaseSelectTheArtistFromTheFollowingListColonText
        End Sub

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
        Protected Friend Sub NotifyPropertyChanged(propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub

        Private _SelectedItem As String
        Private _SelectedArtistName As String
        Public Property SelectedArtistName As String
            Get
                Return _SelectedArtistName
            End Get
            Set(value As String)
                If _SelectedArtistName Is Nothing OrElse (Not _SelectedArtistName.Equals(value)) Then
                    _SelectedArtistName = value
                    NotifyPropertyChanged("SelectedArtistName")
                End If
            End Set
        End Property

        ''' <summary>
        ''' Show copies this into the window title only when it is non-empty; otherwise the window
        ''' keeps its own title.
        ''' </summary>
        Public DialogTitle As String
        Public Property AllowFreeText As Boolean
        Public Property PromptText As String

    End Class

    ''' <summary>
    ''' Presents the user with a modal window to select a item artist.
    ''' </summary>
    Public Shared Function Show(centerOverElement As FrameworkElement, artistInfos As List(Of ArtistInfo), Optional params As SelectArtistParams = Nothing) As String
        ___BRDebug.EnterMethod2(DebugMode.Trace, "")
        ' A missing list returns Nothing without opening a window, which the caller cannot tell
        ' apart from a cancel.
        If artistInfos Is Nothing Then ___BRDebug.ExitMethod2(DebugMode.Trace, "No artistInfos supplied") : Return Nothing
        If params Is Nothing Then params = New SelectArtistParams()
        ' VB string comparison treats Nothing as empty, so a missing prompt is left alone.
        ' "Choose" becomes "Choose:", while "Choose: " stays as it is because the check trims
        ' first. Calling Show again with the same params adds no second colon.
        If params.PromptText > "" AndAlso (Not params.PromptText.Trim.EndsWith(":", StringComparison.InvariantCultureIgnoreCase)) Then params.PromptText += ":"
        ' Invoke runs the lambda synchronously on the UI thread and returns its Boolean, so Show
        ' can be called from another thread and blocks until the dialog closes.
        Dim result = Application.Current.Dispatcher.Invoke(
            Function()
                'Guarantees that the window's `Loaded` etc. events get raised.
                Dim w As New SelectArtistWindow(artistInfos)
                Dim success As Boolean = False
                Using New HelperWpf.WindowCenterer(w, centerOverElement)
                    If params.DialogTitle > "" Then w.Title = params.DialogTitle
                    w.Parameters = params
                    w.ShowDialog()
                    ' DialogResult is True only when OK was pressed; any other way of closing
                    ' leaves it False, which counts as no selection.
                    If w.DialogResult.GetValueOrDefault Then success = True
                End Using
                w.Close()
                Return success
            End Function)
        If result Then
            ___BRDebug.ExitMethod2(DebugMode.Trace, $"SelectedArtistName:{params?.SelectedArtistName}")
            Return params.SelectedArtistName
        Else
            ___BRDebug.ExitMethod2(DebugMode.Trace, "None selected")
            Return Nothing
        End If
    End Function

#End Region

#Region "Private members"

    Private ReadOnly _WindowWatcher As New WindowWatcher(Me)

    Private Sub Me_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' WPF elements format with en-US by default; this makes displayed values use the current
        ' thread's culture instead.
        MyBase.Language = XmlLanguage.GetLanguage(Thread.CurrentThread.CurrentCulture.Name)
    End Sub

    Private Sub CancelButton_Click(sender As Object, e As RoutedEventArgs) Handles CancelButton.Click
        _WindowWatcher.UserClickedCancel()
        ' Clearing the name keeps a stale selection out of the caller's params. Closing without
        ' setting DialogResult makes ShowDialog report False.
        Me.Parameters.SelectedArtistName = Nothing
        Me.Close()
    End Sub

    Private Sub OkButton_Click(sender As Object, e As RoutedEventArgs) Handles OkButton.Click
        _WindowWatcher.UserClickedOk()
        ' Setting DialogResult on a modal window closes it and makes ShowDialog return True.
        Me.DialogResult = True
    End Sub


#End Region

#Region "Subs overridden in derived class"

    Protected Overrides Sub OnSourceInitialized(e As EventArgs)
        If TelerikMethods.Current.IsDarkTheme Then
            BackgroundColourManager.HookWindowForBackground(Me)
        End If
    End Sub

#End Region

End Class
