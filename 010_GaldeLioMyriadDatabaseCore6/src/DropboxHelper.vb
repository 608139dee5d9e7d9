' Wraps a Dropbox API client for one account and keeps its credentials in an IDropboxSettings
' object. InitialiseAsync stores the settings and builds a client from the saved access and
' refresh tokens. It then checks the token with an echo call, falls back to a refresh, and loads
' the full account when authorised. Later listing, delete and download calls each call
' RefreshTokenAsync first, and when team space is chosen they go through a client rooted at the
' account's root namespace. InitialiseAsync must run before any of them, since they rely on
' _client, Settings and, for team space, _fullAccount.
Imports System.ComponentModel
Imports System.IO
Imports System.Windows
Imports System.Windows.Media
Imports Dropbox.Api
Imports Dropbox.Api.Common
Imports Dropbox.Api.Files
Imports Dropbox.Api.Users
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.My.Resources

Public Class DropboxHelper
    Implements IDisposable
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Raises PropertyChanged with the given name as-is, so callers must pass the exact property
    ''' name for bindings to update.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    ''' <summary>
    ''' Each app has a key and secret pair; InitialiseAsync receives the pair to use as arguments
    ''' rather than reading these constants itself.
    ''' </summary>
    Public Const DROPBOX_AUTOIMPORTER_APP_KEY As String = "YOUR_DROPBOX_AUTOIMPORTER_APP_KEY"
    Public Const DROPBOX_AUTOIMPORTER_APP_SECRET As String = "YOUR_DROPBOX_AUTOIMPORTER_APP_SECRET"

    Public Const DROPBOX_PLAYOUTBACKUP_APP_KEY As String = "YOUR_DROPBOX_PLAYOUTBACKUP_APP_KEY"
    Public Const DROPBOX_PLAYOUTBACKUP_APP_SECRET As String = "YOUR_DROPBOX_PLAYOUTBACKUP_APP_SECRET"

    Public Const DROPBOX_PLAYOUT_APP_KEY As String = "YOUR_DROPBOX_PLAYOUT_APP_KEY"
    Public Const DROPBOX_PLAYOUT_APP_SECRET As String = "YOUR_DROPBOX_PLAYOUT_APP_SECRET"

    ''' <summary>
    ''' Owned by this helper: InitialiseAsync disposes any previous client before building a new
    ''' one, and Dispose releases the current one.
    ''' </summary>
    Dim _client As DropboxClient
    ''' <summary>
    ''' Filled only by GetAccountNameAsync after a successful authorisation; its RootInfo supplies
    ''' the namespace id for team-space calls and the shared-folder comparison.
    ''' </summary>
    Dim _fullAccount As FullAccount
    Dim _useTeamSpace As Boolean

    Dim _uiParent As FrameworkElement

    ''' <summary>
    ''' The setter is private, so only InitialiseAsync and ClearCredentials change this; it notifies
    ''' only on an actual change.
    ''' </summary>
    Public Property IsAuthorised As Boolean
        Get
            Return _IsAuthorised
        End Get
        Private Set(value As Boolean)
            If Not _IsAuthorised.Equals(value) Then
                _IsAuthorised = value
                NotifyPropertyChanged("IsAuthorised")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Date.MinValue, set by InitialiseAsync, makes the next RefreshTokenAsync call always contact
    ''' the server.
    ''' </summary>
    Dim _lastTokenRefreshUtc As Date

    Private _Settings As IDropboxSettings
    Public Property Settings As IDropboxSettings
        Get
            Return _Settings
        End Get
        Set(value As IDropboxSettings)
            ' When no settings were held yet, any assignment notifies, even assigning Nothing.
            If _Settings Is Nothing OrElse Not _Settings.Equals(value) Then
                _Settings = value
                NotifyPropertyChanged("Settings")
            End If
        End Set
    End Property

    Private _IncludeSubDirectories As Boolean
    Public Property IncludeSubDirectories As Boolean
        Get
            Return _IncludeSubDirectories
        End Get
        Set
            If Not _IncludeSubDirectories.Equals(Value) Then
                _IncludeSubDirectories = Value
                NotifyPropertyChanged("IncludeSubDirectories")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Wipes every stored token field and the listing cursor. Settings must already be set, or the
    ''' first line throws.
    ''' </summary>
    Private Sub ClearCredentials()
        Settings.AccountId = Nothing
        Settings.AccountName = Nothing
        Settings.AccessToken = Nothing
        Settings.RefreshToken = Nothing
        Settings.TokenExpiryUtc = Nothing
        Settings.Cursor = Nothing
        IsAuthorised = False
    End Sub

    Dim _isMonitoring As Boolean
    Private _IsAuthorised As Boolean

    ''' <summary>
    ''' Checks run in priority order, so a folder that is both read-only and shared shows the
    ''' Restricted icon. tooltipOut is only written for the special icons and is left untouched for
    ''' the plain folder icon.
    ''' </summary>
    Public Function GetImageSourceForFolderMetadata(parentElement As FrameworkElement, metadata As Metadata, ByRef tooltipOut As String) As ImageSource
        If metadata?.AsFolder Is Nothing Then
            Return parentElement.TryFindResource("DropboxFolder16Image")
        Else
            With metadata.AsFolder
                If .SharingInfo Is Nothing Then
                    Return parentElement.TryFindResource("DropboxFolder16Image")
                Else
                    If .SharingInfo.NoAccess Then
                        tooltipOut = "No Access"
                        Return parentElement.TryFindResource("DropboxFolderNoAccess16Image")
                    ElseIf .SharingInfo.TraverseOnly Then
                        tooltipOut = "Traverse Only"
                        Return parentElement.TryFindResource("DropboxFolderTraverseOnly16Image")
                    ElseIf .SharingInfo.ReadOnly Then
                        tooltipOut = "Restricted"
                        Return parentElement.TryFindResource("DropboxFolderRestricted16Image")
                    ElseIf Not .SharedFolderId Is Nothing Then
                        tooltipOut = "Shared"
                        Return parentElement.TryFindResource("DropboxFolderShared16Image")
                    ElseIf Not .ParentSharedFolderId Is Nothing Then
                        ' A folder whose parent shared folder is the account's own root namespace
                        ' is treated as plain. For example, a folder directly inside a team root
                        ' gets the ordinary icon. It is also treated as plain when the account has
                        ' not been loaded.
                        If _fullAccount?.RootInfo IsNot Nothing Then
                            If Not .ParentSharedFolderId = _fullAccount.RootInfo.RootNamespaceId Then
                                tooltipOut = "Shared"
                                Return parentElement.TryFindResource("DropboxFolderShared16Image")
                            End If
                        End If
                    End If
                    Return parentElement.TryFindResource("DropboxFolder16Image")
                End If
            End With
        End If
    End Function

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Only the client is released, and only on an explicit Dispose; the flag is set either way
        ' so repeated calls do nothing.
        If Not Me.disposedValue Then
            If disposing Then
                _client?.Dispose()
            End If
        End If
        Me.disposedValue = True
    End Sub


    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

    Public Async Function InitialiseAsync(
                                          settings As IDropboxSettings,
                                          appName As String,
                                          teamSpace As Boolean,
                                          appKey As String,
                                          appSecret As String,
                                          includeSubDirsWhenListingFolders As Boolean
                                          ) As Task(Of BooleanResult)

        ' Assigning through the properties rather than the fields raises change notifications for
        ' bound UI.
        Me.Settings = settings
        IncludeSubDirectories = includeSubDirsWhenListingFolders
        _client?.Dispose()
        ' Missing tokens are passed as empty strings, so the client is built before the account is
        ' authorised.
        _client = New DropboxClient(If(Me.Settings.AccessToken, ""), If(Me.Settings.RefreshToken, ""), appKey, appSecret, New DropboxClientConfig(appName))
        ' Resetting the throttle guarantees the fallback refresh below really contacts the server.
        _lastTokenRefreshUtc = Date.MinValue
        _useTeamSpace = teamSpace

        Dim authorised As Boolean = Await CheckTokenAsync()
        If Not authorised Then
            Dim refreshResult As BooleanResult = Await RefreshTokenAsync()
            ' A refresh that reported an error is returned as-is, which leaves IsAuthorised at its
            ' previous value.
            If refreshResult?.FailOrExceptionMessage() > "" Then Return refreshResult
            If refreshResult?.Result Then authorised = True
        End If
        IsAuthorised = authorised

        If IsAuthorised Then
            ' Loads _fullAccount, which the team-space paths and folder icons depend on.
            Await GetAccountNameAsync()
        End If

        Return New BooleanResult(IsAuthorised)
    End Function


    Public Async Function CheckTokenAsync() As Task(Of Boolean)

        ' The check endpoint echoes the query back, so a matching reply proves the token was
        ' accepted. Any exception counts as unauthorised.
        Dim arg = New Check.EchoArg("BRCHECKTOKEN")

        Try
            Dim r = Await _client.Check.UserAsync(arg)
            Return r.Result = arg.Query
        Catch ex As Exception

        End Try
        Return False

    End Function

    Private Async Function GetAccountNameAsync() As Task
        _fullAccount = Await _client.Users.GetCurrentAccountAsync()
        ' Copies the display name into the settings so it persists alongside the tokens.
        Settings.AccountName = _fullAccount.Name.DisplayName
    End Function

    Public Async Function RefreshTokenAsync() As Task(Of BooleanResult)
        ___BRDebug.EnterMethod2(DebugMode.Method, "", "RefreshTokenAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\ImporterGroups\Dropbox\DropboxHelper.vb", 160)
        ' did we attempt not so long ago?
        If (_lastTokenRefreshUtc + TimeSpan.FromHours(1)) > Date.UtcNow Then
            ___BRDebug.ExitMethod2(DebugMode.Method, "Refresh not needed yet", "RefreshTokenAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\ImporterGroups\Dropbox\DropboxHelper.vb", 163)
            Return BooleanResult.TrueResult
        End If

        Dim result As Boolean

        Try
            result = Await _client.RefreshAccessToken()
            _lastTokenRefreshUtc = Date.UtcNow
            Return New BooleanResult(result)
        Catch ex As Exception
            ' The exception travels back inside the result instead of being thrown. The Finally
            ' block still logs the result after either Return.
            Return New BooleanResult(___BRDebug.ReportError("refreshing the dropbox token", ex, True, False), ex)
        Finally
            ___BRDebug.ExitMethod2(DebugMode.Method, "Result: " & result, "RefreshTokenAsync", "D:\Developer\Repos\MyriadPlayout6\MyriadDatabaseCore6\ImporterGroups\Dropbox\DropboxHelper.vb", 182)
        End Try

    End Function


    Public Async Function LogoutAsync() As Task

        Try
            ' Revocation errors are ignored so the local credentials are cleared even when offline
            ' or the token is already invalid.
            Await _client.Auth.TokenRevokeAsync()
        Catch ex As Exception
        End Try

        ClearCredentials()
    End Function

    Public Async Function ReadFolderContentsAsync() As Task(Of List(Of Metadata))
        ' get all items of all folders in the importer path
        Await RefreshTokenAsync()
        Dim folderContents As New List(Of Metadata)

        Dim hasMore As Boolean
        Dim cursor As String = Nothing

        ' The API addresses the root as an empty path, so "/" is translated here.
        Dim path As String = If(String.Equals(Settings.DropboxPath, "/"), "", Settings.DropboxPath)
        ' The second argument is the recursive flag, so IncludeSubDirectories decides whether
        ' nested items are listed too.
        Dim listFolderArg As New ListFolderArg(path, IncludeSubDirectories, False, False, False, True, Nothing, Nothing, Nothing, False)

        Dim client As DropboxClient
        If _useTeamSpace Then
            ' Team-space calls resolve paths against the account's root namespace; this needs
            ' _fullAccount from a successful InitialiseAsync.
            client = _client.WithPathRoot(New PathRoot.NamespaceId(_fullAccount.RootInfo.RootNamespaceId))
        Else
            client = _client
        End If

        Dim result As ListFolderResult = Await client.Files.ListFolderAsync(listFolderArg)
        If result IsNot Nothing Then
            If HasItems(result.Entries) Then
                folderContents.AddRange(result.Entries)
            End If
            hasMore = result.HasMore
            cursor = result.Cursor
        End If

        ' Each page returns a new cursor that must be sent with the next request; listing stops
        ' when the server reports no more pages.
        While hasMore
            result = Await client.Files.ListFolderContinueAsync(New ListFolderContinueArg(cursor))
            ' A missing result ends the listing; an empty page continues while HasMore is set.
            If result Is Nothing Then Exit While
            If HasItems(result.Entries) Then folderContents.AddRange(result.Entries)
            hasMore = result.HasMore
            cursor = result.Cursor
        End While

        Return folderContents

    End Function

    ''' <summary>
    ''' Lists one level only, keeps folder entries, and returns them sorted by name. The path is
    ''' passed unchanged, unlike ReadFolderContentsAsync, which maps "/".
    ''' </summary>
    Public Async Function GetFoldersAsync(path As String) As Task(Of List(Of Metadata))

        Await RefreshTokenAsync()

        Dim client As DropboxClient

        If _useTeamSpace Then
            client = _client.WithPathRoot(New PathRoot.NamespaceId(_fullAccount.RootInfo.RootNamespaceId))
        Else
            client = _client
        End If

        Dim listFolderArg As New ListFolderArg(path, False, False, False, False, True, Nothing, Nothing, Nothing, True)

        Dim folders As New List(Of Metadata)

        Dim hasMore As Boolean
        Dim cursor As String = Nothing

        Dim result As ListFolderResult = Await client.Files.ListFolderAsync(listFolderArg)
        If result IsNot Nothing Then
            folders.AddRange(result.Entries.Where(Function(en) en.IsFolder))
            hasMore = result.HasMore
            cursor = result.Cursor
        End If

        While hasMore
            result = Await client.Files.ListFolderContinueAsync(New ListFolderContinueArg(cursor))
            If result IsNot Nothing Then
                folders.AddRange(result.Entries.Where(Function(en) en.IsFolder))
            End If
            hasMore = result.HasMore
            cursor = result.Cursor
        End While

        ' The sort uses the default string ordering of the Name property.
        Return (From m In folders Order By m.Name).ToList

    End Function

    ''' <summary>
    ''' Any failure is logged and reported as False rather than thrown. The delete response itself
    ''' is not used.
    ''' </summary>
    Public Async Function DeleteFileAsync(path As String) As Task(Of Boolean)

        Await RefreshTokenAsync()

        Dim client As DropboxClient
        If _useTeamSpace Then
            client = _client.WithPathRoot(New PathRoot.NamespaceId(_fullAccount.RootInfo.RootNamespaceId))
        Else
            client = _client
        End If

        Dim deleteArg As New DeleteArg(path)
        Try
            Dim result = Await client.Files.DeleteV2Async(deleteArg)

            Return True

        Catch ex As Exception
            ___BRDebug.AppendException2(ex)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Streams the file to localPath, overwriting any existing file, and updates progress as it
    ''' goes. Errors propagate as exceptions, so the only value it returns is True.
    ''' </summary>
    Public Async Function DownloadFileAsync(path As String, localPath As String, progress As ProgressClass) As Task(Of Boolean)
        Await RefreshTokenAsync()

        Dim downloadArg As New DownloadArg(path)

        If progress IsNot Nothing Then
            progress.MultiLineCaption = String.Format(GeneralResources.DownloadingValueEllipsisText, IO.Path.GetFileName(path))
        End If

        Dim client As DropboxClient
        If _useTeamSpace Then
            client = _client.WithPathRoot(New PathRoot.NamespaceId(_fullAccount.RootInfo.RootNamespaceId))
        Else
            client = _client
        End If

        Using response = Await client.Files.DownloadAsync(downloadArg)
            Using fileStream = New FileStream(localPath, FileMode.Create, FileAccess.Write, FileShare.None)
                ' The size comes from the file's metadata in the download response and is the
                ' denominator for the percentage below.
                Dim totalLength As Long = response.Response.Size
                Dim totalBytesRead As Long = 0

                Using stream = Await response.GetContentAsStreamAsync()
                    ' The content is copied in 4096-byte chunks until a read returns zero.
                    Dim buffer(4095) As Byte
                    Dim bytesRead As Long = stream.Read(buffer, 0, buffer.Length)

                    While bytesRead > 0
                        fileStream.Write(buffer, 0, CInt(bytesRead))
                        totalBytesRead += bytesRead
                        If progress IsNot Nothing Then
                            ' For example, 1024 of 4096 bytes read gives 25.
                            progress.CurrentActionProgress = CDbl(totalBytesRead / totalLength) * 100.0
                        End If
                        bytesRead = stream.Read(buffer, 0, buffer.Length)
                    End While

                End Using
            End Using
        End Using


        Return True

    End Function



End Class
