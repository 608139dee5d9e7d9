' Lets the user write a social media message into a SocialMediaPostParams object and confirm it in
' a dialog. Typing updates a remaining-character count. Two insert commands put text into the text
' box: a .txt file name from SocialFilesLocation, wrapped in angle brackets, or a fixed
' placeholder token. ReturnPostCommand checks that there is a message and at least one
' destination, sends telemetry through the window watcher, then closes the dialog with a True
' result. A value converter in the same file turns a nesting level into a left margin.
Imports System.ComponentModel
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadDatabaseCore6.UI.My.Resources
Imports GaldeLio.MyriadDatabaseCore6.SocialMedia
Imports Prism.Commands
Imports Telerik.Windows.Controls
Imports System.Windows.Controls.Primitives

Public Class SocialMediaMessageWindow
  Implements INotifyPropertyChanged

  Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
  Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
    RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
  End Sub

  ' ReSharper disable once UnusedMember.Global
  Private Sub Show()
    MyBase.Show()
  End Sub

#Region "Window Setup Stuff"
  ''' <summary>
  ''' The watcher is tied to this window and receives both the ReturnPost telemetry and the OK
  ''' notification.
  ''' </summary>
  Private _WindowWatcher As New WindowWatcher(Me)

  Public Property Params As SocialMediaPostParams
    Get
      Return _Params
    End Get

    Set(value As SocialMediaPostParams)
      ' The first assignment always notifies, because the field starts as Nothing; after that, it
      ' notifies only when Equals reports a different object.
      If _Params Is Nothing OrElse Not _Params.Equals(value) Then
        _Params = value
        NotifyPropertyChanged("Params")
      End If
    End Set
  End Property
  Private _Params As SocialMediaPostParams

  Public Property MessageCharsLeft As Integer
    Get
      Return _MessageCharsLeft
    End Get

    Set(value As Integer)
      ' Keystrokes that leave the count unchanged raise no notification.
      If Not _MessageCharsLeft.Equals(value) Then
        _MessageCharsLeft = value
        NotifyPropertyChanged("MessageCharsLeft")
      End If
    End Set
  End Property
  ''' <summary>
  ''' Starts at the full limit to match the empty text box.
  ''' </summary>
  Private _MessageCharsLeft As Integer = SocialMediaPostParams.MaxMessageLength

  Private Sub SocialTextBox_TextChanged(sender As Object, e As TextChangedEventArgs) Handles SocialTextBox.TextChanged
    ' If the sender is not a RadWatermarkTextBox, the count is left as it was.
    Dim thisTextBox = TryCast(sender, RadWatermarkTextBox)
    If thisTextBox IsNot Nothing Then
      Dim thisTextLength As Integer = thisTextBox.Text.Length
      ' Goes negative once the text passes the limit; for example, 10 characters over gives -10.
      ' Nothing here trims the text.
      MessageCharsLeft = SocialMediaPostParams.MaxMessageLength - thisTextLength
    End If
  End Sub

  Protected Overrides Sub OnSourceInitialized(e As EventArgs)
    If TelerikMethods.Current.IsDarkTheme Then
      BackgroundColourManager.HookWindowForBackground(Me)
    End If
  End Sub

  ''' <summary>
  ''' This constructor leaves SocialFilesLocation and Params unset, so callers outside the class use
  ''' the public constructor.
  ''' </summary>
  Private Sub New()
    InitializeComponent()
  End Sub

  Public Sub New(socialFilesLocation As String, params As SocialMediaPostParams)
    InitializeComponent()

    ' Assigning the location runs its setter, which reads the folder straight away.
    Me.SocialFilesLocation = socialFilesLocation

    ' A Nothing argument is replaced with a default object, so bindings and ReturnPost always have
    ' an instance to work on.
    If params Is Nothing Then params = New SocialMediaPostParams
    Me.Params = params
  End Sub
#End Region

#Region "Ok/Cancel Buttons"
  ''' <summary>
  ''' ReturnPost takes no parameter, so whatever the command is invoked with is ignored.
  ''' </summary>
  Public ReadOnly Property ReturnPostCommand As DelegateCommand(Of MediaItemViewModel) = New DelegateCommand(Of MediaItemViewModel)(AddressOf ReturnPost)
  Private Sub ReturnPost()

    With Params
      ' A message of only whitespace counts as empty: a warning is shown and the dialog stays
      ' open.
      If String.IsNullOrWhiteSpace(Params.MessageToPost) Then
        MessageBox.Show(DatabaseResources.YouMustEnterMessageToPostToSocialMediaNetworksText, ___BRGeneral.GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
        Exit Sub
      End If
      ' Each destination flag is nullable, and only True counts as selected. For example, Facebook
      ' Nothing, Bluesky False, Twitter Nothing and InAppNotification Nothing all count as
      ' unselected, so the warning is shown.
      If Not (.PostToFacebook.HasValue AndAlso .PostToFacebook.Value) AndAlso Not (.PostToBluesky.HasValue AndAlso .PostToBluesky.Value) AndAlso Not (.PostToTwitter.HasValue AndAlso .PostToTwitter.Value) AndAlso Not (.InAppNotification.HasValue AndAlso .InAppNotification.Value) Then
        MessageBox.Show(DatabaseResources.YouMustSelectAtLeastOneSocialMediaNetworkOrDestinationToPostThisMessageToText, ___BRGeneral.GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
        Exit Sub
      End If

      'All criteria met, save the return criteria with feedback.

      Dim eventProperties As New Dictionary(Of String, String) From {
                {"postToFacebook", .PostToFacebook.ToString},
                {"postToBluesky", .PostToBluesky.ToString},
                {"postToTwitter", .PostToTwitter.ToString},
                {"inAppNotification", .InAppNotification.ToString}
                }
      Dim eventMetrics As New Dictionary(Of String, Double)
      ' The length metric is recorded only for a non-empty message.
      If .MessageToPost > "" Then eventMetrics.Add("postLength", .MessageToPost.Length)
      ' The flags are sent as strings, so a Nothing flag becomes an empty string, "True" or
      ' "False" otherwise.
      _WindowWatcher.TrackEvent("ReturnPost", eventProperties, eventMetrics)

      ' The watcher is told about OK before DialogResult closes the window.
      _WindowWatcher.UserClickedOk()
    End With

    ' This closes the dialog and returns True to the ShowDialog caller.
    Me.DialogResult = True


  End Sub
#End Region

  Private Sub MediaLibraryWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
    ' Bound values are formatted by the user's current culture rather than the WPF default
    ' language.
    Me.Language = System.Windows.Markup.XmlLanguage.GetLanguage(System.Threading.Thread.CurrentThread.CurrentCulture.Name)
  End Sub

#Region "Insert Social File Stuff"
  Public Property SocialFilesLocation As String
    Get
      Return _SocialFilesLocation
    End Get
    Set(value As String)
      ' Re-reading assigns a new list instance, and List equality is by reference, so SocialFiles
      ' also notifies whenever the location changes.
      If _SocialFilesLocation Is Nothing OrElse Not _SocialFilesLocation.Equals(value) Then
        _SocialFilesLocation = value
        SocialFiles = ReadSocialFiles()
        NotifyPropertyChanged("SocialFilesLocation")
      End If
    End Set
  End Property
  Private _SocialFilesLocation As String

  Public Property SocialFiles As List(Of String)
    Get
      ' Read lazily. While the read yields Nothing, every get reads the folder again.
      If _SocialFiles Is Nothing Then
        _SocialFiles = ReadSocialFiles()
      End If
      Return _SocialFiles
    End Get
    Set(value As List(Of String))
      If _SocialFiles Is Nothing OrElse Not _SocialFiles.Equals(value) Then
        _SocialFiles = value
        NotifyPropertyChanged("SocialFiles")
      End If
    End Set
  End Property
  Private _SocialFiles As List(Of String)

  Private Function ReadSocialFiles() As List(Of String)
    Try
      ' An empty location returns Nothing, the same result as a failed read.
      If String.IsNullOrWhiteSpace(_SocialFilesLocation) Then
        Return Nothing
      End If

      ' Only .txt files directly in the folder are listed; subfolders are not searched.
      Dim maybeFiles As List(Of String) = Directory.GetFiles(_SocialFilesLocation, "*.txt", IO.SearchOption.TopDirectoryOnly).ToList
      If maybeFiles.Any Then
        ' Only file names are kept, not full paths. An empty folder gives an empty list rather
        ' than Nothing.
        maybeFiles = maybeFiles.Select(Function(f) Path.GetFileName(f)).ToList
      End If

      Return maybeFiles
    Catch ex As Exception
      ' Any error, such as a missing folder or denied access, yields Nothing, so no files are
      ' offered.
      Return Nothing
    End Try

  End Function

  Public ReadOnly Property InsertSocialFileCommand As DelegateCommand(Of String) = New DelegateCommand(Of String)(AddressOf ExecuteInsertSocialFile)
  Private Sub ExecuteInsertSocialFile(arg As String)
    If Not String.IsNullOrWhiteSpace(arg) Then
      ' Replaces the current selection and leaves the inserted text selected; for example,
      ' "promo.txt" becomes "<promo.txt>".
      Me.SocialTextBox.SelectedText = "<" & arg & ">"
    End If
  End Sub

#End Region

#Region "Insert Social String Stuff"
  Public Property SocialStrings As List(Of SocialString)
    Get
      If _SocialStrings Is Nothing Then
        ' The token list is built on the first read and reused after that.
        FillSocialStrings()
      End If
      Return _SocialStrings
    End Get
    Set(value As List(Of SocialString))
      If _SocialStrings Is Nothing OrElse Not _SocialStrings.Equals(value) Then
        _SocialStrings = value
        NotifyPropertyChanged("SocialStrings")
      End If
    End Set
  End Property
  Private _SocialStrings As List(Of SocialString)

  Private Sub FillSocialStrings()
    ' Each token is inserted literally, and its caption from the resources is what the user sees.
    _SocialStrings = New List(Of SocialString) From {
      New SocialString("<OCP_SPECIAL_USERFULLNAME>", DatabaseResources.CurrentUserNameText),
      New SocialString("<OCP_SPECIAL_USERLOGINNAME>", DatabaseResources.CurrentUserLoginNameText),
      New SocialString("<OCP_SPECIAL_PRESENTERFULLNAME>", DatabaseResources.CurrentPresenterNameText),
      New SocialString("<OCP_SPECIAL_PRESENTERLOGINNAME>", DatabaseResources.CurrentPresenterLoginNameText),
      New SocialString("<OCP_SPECIAL_PRESENTERS>", DatabaseResources.AllCurrentPresentersNamesText),
      New SocialString("<OCP_SPECIAL_SHOWREFERENCE>", DatabaseResources.CurrentShowClockNameText),
      New SocialString("<OCP_SPECIAL_SHOWNAME>", DatabaseResources.CurrentShowNameText),
      New SocialString("<OCP_SPECIAL_SHOWTITLE>", DatabaseResources.CurrentShowTitleText),
      New SocialString("<OCP_SPECIAL_NOWHOUR12>", DatabaseResources.CurrentHourIn12HourFormatText),
      New SocialString("<OCP_SPECIAL_NOWHOUR24>", DatabaseResources.CurrentHourIn24HourFormatText),
      New SocialString("<OCP_SPECIAL_NOW_H>", DatabaseResources.CurrentHourText),
      New SocialString("<OCP_SPECIAL_NOW_HH>", DatabaseResources.CurrentHourWithLeadingZeroText),
      New SocialString("<OCP_SPECIAL_NEXTHOUR12>", DatabaseResources.NextHourIn12HourFormatText),
      New SocialString("<OCP_SPECIAL_NEXTHOUR24>", DatabaseResources.NextHourIn24HourFormatText),
      New SocialString("<OCP_SPECIAL_NEXT_H>", DatabaseResources.NextHourText),
      New SocialString("<OCP_SPECIAL_NEXT_HH>", DatabaseResources.NextHourWithLeadingZeroText)
    }
  End Sub

  ''' <summary>
  ''' Pairs the literal token to insert with the caption shown for it.
  ''' </summary>
  Public Class SocialString
    Public Property StringToAdd As String
    Public Property Caption As String
    Public Sub New(stringToAdd As String, caption As String)
      Me.StringToAdd = stringToAdd
      Me.Caption = caption
    End Sub
  End Class

  Public ReadOnly Property InsertSocialStringCommand As DelegateCommand(Of SocialString) = New DelegateCommand(Of SocialString)(AddressOf ExecuteInsertSocialString)
  Private Sub ExecuteInsertSocialString(arg As SocialString)
    ' A Nothing argument or a blank token does nothing.
    If Not String.IsNullOrWhiteSpace(arg?.StringToAdd) Then
      Me.SocialTextBox.SelectedText = arg.StringToAdd
      ' Setting SelectedText leaves the new text selected, so moving the start past it and
      ' clearing the length puts the caret after it. For example, start 5 plus
      ' "<OCP_SPECIAL_SHOWNAME>" (22 characters) gives 27.
      Me.SocialTextBox.SelectionStart += arg.StringToAdd.Length
      Me.SocialTextBox.SelectionLength = 0
    End If
  End Sub
#End Region

End Class


''' <summary>
''' Turns a numeric nesting level into a left-only margin for indenting items.
''' </summary>
Public Class LevelToIndentConverter
  Implements System.Windows.Data.IValueConverter

  ' indent space per level
  Const INDENT As Integer = 20

  Private Function Convert(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
    ' The level is multiplied by 20, so level 3 gives a left margin of 60. CInt of Nothing gives
    ' 0, which means no indent.
    Return New Windows.Thickness(CInt(value) * INDENT, 0, 0, 0)
  End Function

  Public Function ConvertBack(ByVal value As Object, ByVal targetType As System.Type, ByVal parameter As Object, ByVal culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
    ' Supports one-way binding only; converting back returns no value.
    Return DependencyProperty.UnsetValue
  End Function
End Class
