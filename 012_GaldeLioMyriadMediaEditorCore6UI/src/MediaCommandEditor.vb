Imports System.Windows.Controls
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadPlayoutCore6.UI.SmoothEdit
Imports Microsoft.Web.WebView2.Core
Imports Microsoft.Web.WebView2.Wpf

''' <summary>
''' Script editor for command items, shown in a WebView2 browser inside the host grid. The page is
''' a plain text area (the Monaco script is not shipped); each change is written to the command
''' text of the view model's media item, and text set on the item is shown in the page.
''' </summary>
Public Class MediaCommandEditor
    Implements IDisposable

    Private ReadOnly _Host As Grid
    Private ReadOnly _MyriadDatabase As MyriadDatabase
    Private WithEvents _ViewModel As SmoothEditViewModel
    Private WithEvents _WebView As WebView2
    Private _PageReady As Boolean
    Private _SettingText As Boolean

    Private Const EditorPage As String =
        "<!DOCTYPE html><html><head><meta charset=""utf-8""><style>html,body{margin:0;height:100%}" &
        "textarea{box-sizing:border-box;width:100%;height:100%;border:0;font-family:Consolas,monospace;font-size:13px}</style></head>" &
        "<body><textarea id=""editor"" spellcheck=""false""></textarea><script>" &
        "var ed=document.getElementById('editor');" &
        "ed.addEventListener('input',function(){window.chrome.webview.postMessage(ed.value);});" &
        "function setText(t){ed.value=t;}" &
        "function insertText(t){var s=ed.selectionStart,e=ed.selectionEnd;ed.value=ed.value.substring(0,s)+t+ed.value.substring(e);" &
        "ed.selectionStart=ed.selectionEnd=s+t.length;ed.focus();window.chrome.webview.postMessage(ed.value);}" &
        "</script></body></html>"

    ''' <summary>
    ''' True = a browser that fails to start is reported to the user; False = it is only logged.
    ''' </summary>
    Public Property ShowWebView2Errors As Boolean = True

    Public Sub New(host As Grid, database As MyriadDatabase, viewModel As SmoothEditViewModel)
        _Host = host
        _MyriadDatabase = database
        _ViewModel = viewModel
    End Sub

    ''' <summary>
    ''' Creates the browser and loads the editor page once; later calls only show the item's text.
    ''' </summary>
    Public Async Function EnsureMonacoEditorAsync() As Task
        If _WebView Is Nothing Then
            _WebView = New WebView2
            _Host.Children.Add(_WebView)
            Try
                Await _WebView.EnsureCoreWebView2Async(Nothing)
                _WebView.CoreWebView2.NavigateToString(EditorPage)
            Catch ex As Exception
                ___BRDebug.AppendException2(ex)
                If ShowWebView2Errors Then
                    MessageBox.Show(ex.Message, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                End If
            End Try
        ElseIf _PageReady Then
            Await ShowItemTextAsync()
        End If
    End Function

    ''' <summary>
    ''' Inserts the text at the caret (replacing any selection); the item's command text follows.
    ''' </summary>
    Public Async Sub InsertText(text As String)
        If _PageReady Then
            Await _WebView.ExecuteScriptAsync("insertText(" & Newtonsoft.Json.JsonConvert.SerializeObject(If(text, "")) & ")")
        ElseIf _ViewModel?.MediaItem IsNot Nothing Then
            _ViewModel.MediaItem.CommandText &= text
        End If
    End Sub

    ''' <summary>
    ''' Points the browser at the view model's item: a command item opens the editor page with its text.
    ''' </summary>
    Public Async Function BrowseToMediaItem() As Task
        If _ViewModel?.MediaItem IsNot Nothing AndAlso _ViewModel.MediaItem.ContentType = MyriadCore6.MediaContentTypesEnum.Command Then Await EnsureMonacoEditorAsync()
    End Function

    Private Async Function ShowItemTextAsync() As Task
        _SettingText = True
        Try
            Await _WebView.ExecuteScriptAsync("setText(" & Newtonsoft.Json.JsonConvert.SerializeObject(If(_ViewModel?.MediaItem?.CommandText, "")) & ")")
        Finally
            _SettingText = False
        End Try
    End Function

    Private Async Sub _WebView_NavigationCompleted(sender As Object, e As CoreWebView2NavigationCompletedEventArgs) Handles _WebView.NavigationCompleted
        _PageReady = e.IsSuccess
        If _PageReady Then Await ShowItemTextAsync()
    End Sub

    Private Sub _WebView_WebMessageReceived(sender As Object, e As CoreWebView2WebMessageReceivedEventArgs) Handles _WebView.WebMessageReceived
        If _SettingText OrElse _ViewModel?.MediaItem Is Nothing Then Return
        Dim text = e.TryGetWebMessageAsString
        If Not String.Equals(_ViewModel.MediaItem.CommandText, text) Then _ViewModel.MediaItem.CommandText = text
    End Sub

    Private Async Sub _ViewModel_PropertyChanged(sender As Object, e As ComponentModel.PropertyChangedEventArgs) Handles _ViewModel.PropertyChanged
        If e.PropertyName = "MediaItem" AndAlso _PageReady Then Await ShowItemTextAsync()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If _WebView IsNot Nothing Then
            _Host.Children.Remove(_WebView)
            _WebView.Dispose()
            _WebView = Nothing
        End If
        _PageReady = False
        _ViewModel = Nothing
    End Sub

End Class
