Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Markup
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Common6.UI

''' <summary>
''' Modal picker that returns one artist group name. Options go in through SelectArtistGroupParams,
''' and the chosen name comes back out on the same object.
''' </summary>
Public Class SelectArtistGroupWindow
    Inherits Window
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Utility method to simplify the calling of a dialog like this.  
    ''' Runs the dialog modally and automatically disposed.
    ''' </summary>
    ''' <returns>Returns the selected Artist Group name or nothing if user did not select</returns>
    Public Shared Function Show(ByVal centerOverElement As FrameworkElement, ByVal ArtistGroupInfos As List(Of ArtistGroupInfo), Optional ByVal params As SelectArtistGroupParams = Nothing) As String
        EnterMethod2()

        If (IsNothing(ArtistGroupInfos)) Then
            ExitMethod2(appendMessage:="No ArtistGroupInfos supplied")
        End If

        'Avoid caller having to supply new SelectArtistGroupParams() just to have defaults
        If (params Is Nothing) Then params = New SelectArtistGroupParams

        'Avoid caller forgetting the ":" at the end of any PromptText
        If params.PromptText > "" AndAlso Not params.PromptText.Trim.EndsWith(":", StringComparison.InvariantCultureIgnoreCase) Then
            ' This changes the caller's params object. For example, "Choose group" becomes "Choose
            ' group:", while "Choose group:" is left unchanged. A Nothing or empty prompt gets no
            ' colon.
            params.PromptText &= ":"
        End If

        ' Marshals onto the UI thread so Show can be called from any thread. The lambda's Boolean
        ' becomes selectedArtist.
        Dim selectedArtist = Application.Current.Dispatcher.Invoke(
            Function()
                Dim win As New SelectArtistGroupWindow(ArtistGroupInfos)

                Dim r As Boolean = False
                ' The centerer lives only for the lifetime of the modal dialog and is disposed
                ' once ShowDialog returns.
                Using New HelperWpf.WindowCenterer(win, centerOverElement)
                    With win
                        If params.DialogTitle > "" Then .Title = params.DialogTitle
                        ' Set before ShowDialog so the bindings to PromptText, AllowFreeText and
                        ' SelectedArtistGroupName see the caller's values. The combo writes the
                        ' choice back into this same object, which is why Show returns it from
                        ' params.
                        .Parameters = params
                        .ShowDialog()
                        ' DialogResult is nullable. Only OK sets it True; Cancel or closing the
                        ' window leaves it False or Nothing.
                        If .DialogResult = True Then
                            r = True
                        End If
                    End With
                End Using
                win.Close()
                Return r
            End Function)

        If (selectedArtist) Then
            ExitMethod2(appendMessage:=$"SelectedArtistGroupName:{params?.SelectedArtistGroupName}")
            Return params.SelectedArtistGroupName
        End If

        ExitMethod2(appendMessage:="None selected")

        Return Nothing
    End Function
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub


    Private ReadOnly _WindowWatcher As WindowWatcher

    Private _ArtistGroupInfos As List(Of ArtistGroupInfo)
    Public Property ArtistGroupInfos As List(Of ArtistGroupInfo)
        Get
            Return _ArtistGroupInfos
        End Get
        Set(value As List(Of ArtistGroupInfo))
            ' List equality is by reference here. While the field is Nothing, every assignment
            ' notifies, even assigning Nothing.
            If _ArtistGroupInfos Is Nothing OrElse Not _ArtistGroupInfos.Equals(value) Then
                _ArtistGroupInfos = value
                NotifyPropertyChanged("ArtistGroupInfos")
            End If
        End Set
    End Property

    Private _Parameters As SelectArtistGroupParams
    Public Property Parameters As SelectArtistGroupParams
        Get
            Return _Parameters
        End Get
        Set(value As SelectArtistGroupParams)
            If _Parameters Is Nothing OrElse Not _Parameters.Equals(value) Then
                _Parameters = value
                NotifyPropertyChanged("Parameters")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Create it and store the ArtistGroupInfos
    ''' </summary>
    ''' <param name="ArtistGroupInfos">ArtistGroup List that is to be searched</param>
    ''' <remarks>Set options before calling ShowDialog</remarks>
    Public Sub New(ByVal ArtistGroupInfos As List(Of ArtistGroupInfo))
        MyBase.New()

        _WindowWatcher = New WindowWatcher(Me)

        InitializeComponent()

        ' Assigned after InitializeComponent so the raised PropertyChanged refreshes the already
        ' bound ItemsSource.
        Me.ArtistGroupInfos = ArtistGroupInfos
    End Sub

    Protected Overrides Sub OnSourceInitialized(e As EventArgs)
        If TelerikMethods.Current.IsDarkTheme Then
            BackgroundColourManager.HookWindowForBackground(Me)
        End If
    End Sub

    ''' <summary>
    ''' Set the language
    ''' </summary>
    Private Sub Me_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' WPF elements default to en-US for binding formatting, so this applies the thread's
        ' culture instead.
        Me.Language = XmlLanguage.GetLanguage(System.Threading.Thread.CurrentThread.CurrentCulture.Name)
    End Sub

    Private Sub CancelButton_Click(sender As Object, e As RoutedEventArgs) Handles CancelButton.Click
        _WindowWatcher.UserClickedCancel()

        ' Clears any typed or picked name so params does not carry a value after a cancel.
        Parameters.SelectedArtistGroupName = Nothing
        Close()
    End Sub

    Private Sub OkButton_Click(sender As Object, e As RoutedEventArgs) Handles OkButton.Click
        _WindowWatcher.UserClickedOk()

        ' Setting DialogResult on a modal window closes it. The name is already in Parameters
        ' because the binding updates on every change.
        DialogResult = True
    End Sub

    ''' <summary>
    ''' Shared between caller and dialog: holds the options in and the selection out.
    ''' </summary>
    Public Class SelectArtistGroupParams
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub

        Public DialogTitle As String

        Private _SelectedItem As String


        Private _SelectedArtistGroupName As String
        Public Property SelectedArtistGroupName As String
            Get
                Return _SelectedArtistGroupName
            End Get
            Set(value As String)
                If _SelectedArtistGroupName Is Nothing OrElse Not _SelectedArtistGroupName.Equals(value) Then
                    _SelectedArtistGroupName = value
                    NotifyPropertyChanged("SelectedArtistGroupName")
                End If
            End Set
        End Property

        ''' <summary>
        ''' True to allow the user to type in a category.  False to limit them to selecting from existing names
        ''' </summary>
        ''' <remarks>Default is false</remarks>
        Public Property AllowFreeText As Boolean

        ''' <summary>
        ''' A dialog prompt in the dialog for the Category.  If not supplied the default is:
        ''' </summary>
        ''' <remarks>Default is "Please select the artist group:"</remarks>
        Public Property PromptText As String = MediaResources.PleaseSelectTheArtistGroupColonText

    End Class

End Class
