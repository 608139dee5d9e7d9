' Shows HTML or plain text in the window's WebControl, and closes the window on Escape. Content
' enters through LoadFromFile or SetText. Each wraps plain text in a minimal black-text body,
' stores the result in FullHtmlText, then navigates WebControl to that string. ShowLargeFonts is
' read only while content is built, so set it before loading; changing it later does not redraw.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Input
Imports System.Windows.Media
Imports GaldeLio.Common6.UI

Public Class SimpleHtmlWindow
    Inherits Window

    Implements INotifyPropertyChanged
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Raises PropertyChanged for the named property so bindings refresh.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Private _ShowLargeFonts As Boolean
    Public Property ShowLargeFonts As Boolean
        Get
            Return _ShowLargeFonts
        End Get
        Set(value As Boolean)
            If Not Me._ShowLargeFonts.Equals(value) Then
                Me._ShowLargeFonts = value
                NotifyPropertyChanged("ShowLargeFonts")
            End If
        End Set
    End Property


    Private _FullHtmlText As String
    Public Property FullHtmlText As String
        Get
            Return Me._FullHtmlText
        End Get
        Set(value As String)
            ' Assigning while the field is still Nothing always raises the event, even if the new
            ' value is also Nothing.
            If Me._FullHtmlText Is Nothing OrElse Not Me._FullHtmlText.Equals(value) Then
                Me._FullHtmlText = value
                Me.NotifyPropertyChanged("FullHtmlText")
            End If
        End Set
    End Property
    Public Sub LoadFromFile(ByVal filename As String)
        ' Starts from an empty document, so FullHtmlText stays empty if the filename is blank or
        ' reading the file throws.
        Me.FullHtmlText = "<html></html>"
        If Not String.IsNullOrWhiteSpace(filename) Then
            filename = Replace(filename, "file://", "", Compare:=CompareMethod.Text)
            Try
                Dim text As String = IO.File.ReadAllText(filename)
                ' VB treats Nothing as "" here, so only non-empty text passes.
                If text > "" Then
                    Dim extension As String = IO.Path.GetExtension(filename).ToLower
                    If extension = ".txt" Then
                        ' Line breaks are normalised in steps (CRLF to LF, LF to CR, CR to <br/>),
                        ' so each break style gives one <br/>. For example, "a\r\nb\nc" becomes
                        ' "a<br/>b<br/>c".
                        text = $"<html><body style='color:#{HelperWpf.ToRgb(Colors.Black):X6}'>{text.Replace(vbCrLf, vbLf).Replace(vbLf, vbCr).Replace(vbCr, "<br/>")}</body></html>"
                    End If
                End If
                If ShowLargeFonts Then
                    FullHtmlText = DbCoreMethods.ProcessHtml(text, ShowLargeFonts, FontFamily, False)
                Else
                    FullHtmlText = text
                End If
                WebControl.NavigateToString(FullHtmlText)
                FileTitle = IO.Path.GetFileNameWithoutExtension(filename)
            Catch ex As Exception

            End Try
        End If
    End Sub
    Public Sub SetText(text As String)
        ' Text already holding "<html" in any case is used as is. Empty text is not wrapped.
        If text > "" AndAlso text.IndexOf("<html", StringComparison.InvariantCultureIgnoreCase) < 0 Then
            text = $"<html><body style='color:#{HelperWpf.ToRgb(Colors.Black):X6};'>{text.Replace(vbCrLf, vbLf).Replace(vbLf, vbCr).Replace(vbCr, "<br/>")}</body></html>"
        End If
        ' Unlike LoadFromFile, this always passes through ProcessHtml, whatever ShowLargeFonts is.
        FullHtmlText = DbCoreMethods.ProcessHtml(text, ShowLargeFonts, FontFamily, False)
        WebControl.NavigateToString(FullHtmlText)
    End Sub


    Private _FileTitle As String
    Public Property FileTitle As String
        Get
            Return Me._FileTitle
        End Get
        Set(value As String)
            If Me._FileTitle Is Nothing OrElse Not Me._FileTitle.Equals(value) Then
                Me._FileTitle = value
                Me.NotifyPropertyChanged("FileTitle")
            End If
        End Set
    End Property


    Protected Overrides Sub OnSourceInitialized(ByVal e As EventArgs)
        If TelerikMethods.Current.IsDarkTheme Then
            BackgroundColourManager.HookWindowForBackground(Me)
        End If
    End Sub

    Private Sub SimpleWebBrowser_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' Applies the current thread culture to WPF formatting in this window.
        Language = Markup.XmlLanguage.GetLanguage(System.Threading.Thread.CurrentThread.CurrentCulture.Name)
        HelperWpf.RemoveWindowControlBoxes(Me)
    End Sub

    Private Sub Me_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.Key
            Case Key.Escape
                ' Marks Escape as handled before closing, so it goes no further.
                e.Handled = True
                Close()
                Exit Sub
        End Select
    End Sub

End Class
