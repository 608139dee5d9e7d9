' Hosts a WPF editor for the parameters of an HTTP request task. The constructor builds the
' parameters from the task's JSON, and the host then assigns the databases and the current user.
' InitialiseViewAsync copies the stored secrets into the password boxes. ValidateTaskParams checks
' the port and the URL, then copies the secrets back. The secrets are moved by code because
' PasswordBox.Password cannot be data-bound, so InitialiseViewAsync must run before editing and
' ValidateTaskParams before the parameters are saved.
Imports System.Windows
Imports System.Windows.Controls
Imports GaldeLio.HardCoreClient6
Imports GaldeLio.MyriadDatabaseCore6.MyriadTasks
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEngineCore6.UI
Imports Newtonsoft.Json
Imports Telerik.Data.Core.Fields
Imports Telerik.Windows.Controls
Imports Telerik.Windows.Controls.GridView
Imports Xceed.Wpf.Toolkit
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.Common6.UI.WPF
Imports GaldeLio.Directory6
Imports GaldeLio.Licensing6
Imports GaldeLio.Multimedia6.UI
Imports GaldeLio.Publishing6
Imports GaldeLio.Publishing6.UI
Imports System.ComponentModel
Imports Microsoft.Graph

Partial Public Class HttpRequestMyriadTaskView
  Implements INotifyPropertyChanged
  Implements IMyriadTaskView

#Region "INotifyPropertyChanged"

  Public Shadows Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

  Protected Friend Sub NotifyPropertyChanged(propName As String)
    RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
  End Sub

#End Region


#Region "IMyriadTaskView"

  Public Sub New(taskInfo As MyriadTaskInfo)
    Try
      ' If deserialization returns Nothing, as it does for the JSON text "null", a fresh instance
      ' is used, and any error thrown is caught below, so the view always starts with parameters.
      TaskParams = If(JsonConvert.DeserializeObject(Of HttpRequestMyriadTask.HttpRequestTaskParams)(taskInfo?.ParamsString), New HttpRequestMyriadTask.HttpRequestTaskParams())
    Catch ex As Exception
      TaskParams = New HttpRequestMyriadTask.HttpRequestTaskParams()
    End Try

    InitializeComponent()
  End Sub

  Public Property MyriadDatabase As MyriadDatabase Implements IMyriadTaskView.MyriadDatabase

  Private _CurrentUser As MyriadUser
  Public Property CurrentUser As MyriadUser Implements IMyriadTaskView.CurrentUser
    Get
      Return _CurrentUser
    End Get
    Set(value As MyriadUser)
      ' Only an equal, non-null current value skips the notification, so assigning Nothing over
      ' Nothing still raises the event.
      If _CurrentUser IsNot Nothing AndAlso _CurrentUser.Equals(value) Then Return

      _CurrentUser = value
      NotifyPropertyChanged("CurrentUser")
    End Set
  End Property

  Private _DirectoryDatabase As DirectoryDatabase
  Public Property DirectoryDatabase As DirectoryDatabase Implements IMyriadTaskView.DirectoryDatabase
    Get
      Return _DirectoryDatabase
    End Get
    Set(value As DirectoryDatabase)
      If _DirectoryDatabase IsNot Nothing AndAlso _DirectoryDatabase.Equals(value) Then Return

      _DirectoryDatabase = value
      NotifyPropertyChanged("DirectoryDatabase")
    End Set
  End Property

  Private _TaskParams As HttpRequestMyriadTask.HttpRequestTaskParams
  Public Property TaskParams As MyriadTaskParamsBase Implements IMyriadTaskView.TaskParams
    Get
      Return _TaskParams
    End Get
    Set(value As MyriadTaskParamsBase)
      ' Both property names are raised so that bindings to the typed HttpRequestTaskParams view
      ' refresh as well.
      If _TaskParams IsNot Nothing AndAlso _TaskParams.Equals(value) Then Return

      _TaskParams = value
      NotifyPropertyChanged("TaskParams")
      NotifyPropertyChanged("HttpRequestTaskParams")
    End Set
  End Property

  Public ReadOnly Property HttpRequestTaskParams As HttpRequestMyriadTask.HttpRequestTaskParams
    Get
      Return _TaskParams
    End Get
  End Property

  ''' <summary>
  ''' Stops at the first failed check, so the secrets are copied into the parameters only when every
  ''' check passes.
  ''' </summary>
  Public Sub ValidateTaskParams() Implements IMyriadTaskView.ValidateTaskParams
    With _TaskParams
      If .Port <= 0 Then
        Throw New Exception(My.Resources.GeneralResources.HttpPortInvalidText)
      End If

      If String.IsNullOrWhiteSpace(.Url) Then
        Throw New Exception(My.Resources.GeneralResources.UrlInvalidText)
      ElseIf .Url.ToLower.StartsWith("http://") Then
        Throw New Exception(My.Resources.GeneralResources.UrlShouldNotStartWithHttpPrefixText)
      ElseIf .Url.ToLower.StartsWith("https://") Then
        Throw New Exception(My.Resources.GeneralResources.UrlShouldNotStartWithHttpsPrefixText)
      End If

      ' This is the only place where edits in the password boxes reach the parameters.
      _TaskParams.Password = PasswordBox.Password
      _TaskParams.BearerToken = BearerTokenPasswordBox.Password
      _TaskParams.XApiKey = XApiKeyPasswordBox.Password
    End With
  End Sub

  Public Async Function InitialiseViewAsync(isNew As Boolean) As Task Implements IMyriadTaskView.InitialiseViewAsync
    ' Awaits an already completed task, so the method runs synchronously and ignores isNew.
    Await Task.CompletedTask

    PasswordBox.Password = _TaskParams.Password
    BearerTokenPasswordBox.Password = _TaskParams.BearerToken
    XApiKeyPasswordBox.Password = _TaskParams.XApiKey
  End Function

#End Region

End Class
