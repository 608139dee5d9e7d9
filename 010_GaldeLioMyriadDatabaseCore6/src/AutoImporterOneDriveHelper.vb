' Connects an importer group to the signed-in user's OneDrive through Microsoft Graph. It uses
' MSAL for sign-in and keeps the MSAL token cache as a UTF-8 string in the group's settings.
' InitialiseAsync must run first: it builds the MSAL client app, hooks the cache read and write
' callbacks, and creates the Graph client over an owned HttpClient whose credential hands out
' whatever token the Authentication property holds at that moment. SignInAsync fills
' Authentication interactively, RefreshTokenAsync renews it silently, and LogoutAsync clears it
' and re-initialises. The browse, tree, delete and download methods then call Graph against the
' cached drive, mostly reporting failures through BooleanResult, ObjectResult or StringResult
' instead of exceptions.
Imports Microsoft.Identity.Client
Imports Azure.Core
Imports System.Threading
Imports Microsoft.Graph.Models
Imports Microsoft.Graph
Imports System.Security.Cryptography.X509Certificates
Imports System.ComponentModel
Imports System.IO
Imports GaldeLio.Common6
Imports System.Net
Imports System.Net.Http
Imports System.Net.Security
Imports Microsoft.Kiota.Abstractions
Imports Microsoft.Kiota.Http.HttpClientLibrary.Middleware
Imports Microsoft.Kiota.Http.HttpClientLibrary.Middleware.Options

Public Class AutoImporterOneDriveHelper

    Implements IDisposable
    Implements INotifyPropertyChanged

    Friend Const ONEDRIVE_AUTOIMPORTER_APPID As String = "YOUR-ONEDRIVE-APP-ID"
    ''' <summary>
    ''' #DBNAME# and #GROUPREF# are replaced by GetImporterGroupTokenFilename.
    ''' </summary>
    Public Const TOKEN_FILENAME_FORMAT As String = "IG-#DBNAME#-#GROUPREF#.odt"
    Private Const ONEDRIVE_APP_NAME As String = "Myriad AutoImporter"
    Private Const ONEDRIVE_PATH_PREFIX As String = "/drive/root:/Apps/Myriad AutoImporter"

    Public Property CancellationToken As CancellationTokenSource = New CancellationTokenSource
    Public Property CurrentDeltaToken As String
    Public Property NextDeltaToken As String

    Private _client As GraphServiceClient
    ''' <summary>
    ''' offline_access lets MSAL obtain refresh tokens so AcquireTokenSilent can renew access later;
    ''' user.read covers the Me and Me.Drive requests.
    ''' </summary>
    Private _scopes() As String = {"files.readwrite.all", "offline_access", "user.read"}
    Private _clientApp As IPublicClientApplication
    Private _importerGroup As ImporterGroups.ImporterGroup
    Private _myriadDatabase As MyriadDatabase
    Private _appName As String
    ''' <summary>
    ''' Set by EnsureDriveIdAsync; the drive calls below read _drive.Id, so they need it set first.
    ''' </summary>
    Private _drive As Drive
    ''' <summary>
    ''' Owned by this instance and shared with _client, so disposing it also leaves the Graph client
    ''' unusable.
    ''' </summary>
    Private _httpClient As HttpClient

    Public ReadOnly Property GraphClient As GraphServiceClient
        Get
            Return _client
        End Get
    End Property

    Public ReadOnly Property DriveId As String
        Get
            ' Nothing until EnsureDriveIdAsync has fetched the drive successfully.
            Return _drive?.Id
        End Get
    End Property

    ''' <summary>
    ''' A reference of 0 falls back to the Guid, e.g. database "Sales" with reference 3 gives
    ''' "IG-Sales-3.odt", while reference 0 puts guid.ToString() in the group slot.
    ''' </summary>
    Public Shared Function GetImporterGroupTokenFilename(myriadDatabaseName As String, importerGroupReference As Integer, guid As Guid) As String

        If importerGroupReference = 0 Then
            Return TOKEN_FILENAME_FORMAT.Replace("#DBNAME#", myriadDatabaseName).Replace("#GROUPREF#", guid.ToString)
        Else
            Return TOKEN_FILENAME_FORMAT.Replace("#DBNAME#", myriadDatabaseName).Replace("#GROUPREF#", ToInvariantString(importerGroupReference))
        End If

    End Function

    ''' <summary>
    ''' MSAL after-access callback: the serialized cache is stored as text in the group settings so
    ''' it survives restarts; an empty or missing cache clears the stored value.
    ''' </summary>
    Private Sub WriteTokenToStorage(args As TokenCacheNotificationArgs)

        Dim tokenCache As Byte() = args.TokenCache.SerializeMsalV3

        If Not IsNothing(tokenCache) AndAlso tokenCache.Any Then
            _importerGroup.Settings.OneDriveToken = System.Text.Encoding.UTF8.GetString(tokenCache)
        Else
            _importerGroup.Settings.OneDriveToken = Nothing
        End If

    End Sub

    ''' <summary>
    ''' MSAL before-access callback: the stored text is turned back into bytes and loaded with
    ''' clear-existing set to True, so the in-memory cache is replaced rather than merged; an empty
    ''' setting leaves the cache as MSAL has it.
    ''' </summary>
    Private Sub ReadTokenFromStorage(args As TokenCacheNotificationArgs)

        If Not String.IsNullOrWhiteSpace(_importerGroup.Settings.OneDriveToken) Then
            args.TokenCache.DeserializeMsalV3(System.Text.Encoding.UTF8.GetBytes(_importerGroup.Settings.OneDriveToken), True)
        End If

    End Sub

    ''' <summary>
    ''' Any connection with SSL policy errors is rejected and logged to debug output and to the
    ''' importer group log; when there are no errors every branch accepts the certificate.
    ''' </summary>
    Private Function CertCallback(sender As Object, certificate As X509Certificate, chain As X509Chain, policyErrors As SslPolicyErrors) As Boolean

        Dim request As Net.HttpWebRequest = TryCast(sender, Net.HttpWebRequest)

        If policyErrors <> SslPolicyErrors.None Then

            Dim errText As String = String.Format(My.Resources.ImporterGroupResources.SslPolicyError0WhenCheckingLocation1Text, policyErrors, If(request?.Host, ""))

            BRDebug2.Append(String.Format("sslPolicyError '{0}'", errText))

            _importerGroup?.AddToLog(errText)

            Return False
        ElseIf request IsNot Nothing Then     'API updates now use HttpClient (https://learn.microsoft.com/en-us/dotnet/api/system.net.servicepointmanager.servercertificatevalidationcallback?view=net-8.0#remarks), but we check for errors always
            ' The last chain element is the root end of the chain; its public key string is read
            ' here but no branch below compares it.
            Dim certificateString As String = chain.ChainElements(chain.ChainElements.Count - 1).Certificate.GetPublicKeyString

            If String.Equals(request.Host, "api.pushover.net", StringComparison.InvariantCultureIgnoreCase) Then
                Return True
            ElseIf String.Equals(request.Host, "graph.microsoft.com", StringComparison.InvariantCultureIgnoreCase) Then
                Return True
            Else
                Return True
            End If
        Else
            Return True
        End If

    End Function

    Private Function IsDriveItemDeleted(item As DriveItem) As Boolean

        ' Graph marks a removed item with a Deleted facet whose State is "deleted"; items without
        ' the facet count as live.
        If item.Deleted IsNot Nothing AndAlso item.Deleted.State = "deleted" Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Folder node used by the tree and browse methods. Folders and Files start as empty lists, but
    ''' FillChildFoldersAsync can set them to Nothing, so readers must check for null.
    ''' </summary>
    <DebuggerDisplay("{Path}")>
    Public Class OneDriveFolder

        Public Sub New()
        End Sub

        Public Property DriveItem As DriveItem

        Public Property Folders As New List(Of OneDriveFolder)
        Public Property Files As New List(Of OneDriveFile)

        ''' <summary>
        ''' In GetTreeAsync this is the full path built from the parent; in FillChildFoldersAsync it
        ''' is only the item name; in GetChildFoldersAsync it is the path below the drive root.
        ''' </summary>
        Public Property Path As String

    End Class

    <DebuggerDisplay("{Path}")>
    Public Class OneDriveFile

        Public Property DriveItem As DriveItem

        Public Property Name As String
        Public Property Path As String

    End Class

    ''' <summary>
    ''' Can be called again, as LogoutAsync does: each call rebuilds the client app and Graph client
    ''' and replaces the previous HttpClient.
    ''' </summary>
    Public Async Function InitialiseAsync(group As ImporterGroups.ImporterGroup, appName As String, myriadDatabase As MyriadDatabase) As Task(Of BooleanResult)

        If group Is Nothing Then Throw New ArgumentNullException(NameOf(group))
        If myriadDatabase Is Nothing Then Throw New ArgumentNullException(NameOf(myriadDatabase))
        _appName = appName
        _importerGroup = group
        _myriadDatabase = myriadDatabase

        'Add in a callback to check certificates are ok
        ServicePointManager.ServerCertificateValidationCallback = New RemoteCertificateValidationCallback(AddressOf CertCallback)

        _clientApp = PublicClientApplicationBuilder.Create(ONEDRIVE_AUTOIMPORTER_APPID).WithDefaultRedirectUri().Build()

        _clientApp.UserTokenCache.SetBeforeAccess(AddressOf ReadTokenFromStorage)
        _clientApp.UserTokenCache.SetAfterAccess(AddressOf WriteTokenToStorage)

        ' Create a new instance of GraphServiceClient with the authentication provider.

        Dim DeviceCodeProvider As TokenCredential = DelegatedTokenCredential.Create(Function(trc As TokenRequestContext, ct As CancellationToken) As AccessToken
                                                                                        ' The credential never acquires tokens itself; it
                                                                                        ' returns the current Authentication token, or an
                                                                                        ' empty AccessToken when not signed in, so
                                                                                        ' SignInAsync or RefreshTokenAsync must fill
                                                                                        ' Authentication beforehand.
                                                                                        If Authentication IsNot Nothing Then Return New AccessToken(Authentication.AccessToken, Authentication.ExpiresOn)

                                                                                        Return New AccessToken
                                                                                    End Function)

        _httpClient?.Dispose()
        Dim client2 As HttpClient = New HttpClient
        _httpClient = client2
        ' No client timeout, so long downloads are not cut off; requests are bounded only by the
        ' cancellation tokens passed in.
        client2.Timeout = Timeout.InfiniteTimeSpan

        _client = New GraphServiceClient(client2, DeviceCodeProvider, _scopes)

        ' The BooleanResult is not checked: a failed silent refresh still lets initialisation
        ' finish, with IsAuthorised left False.
        Await RefreshTokenAsync()

        Try
            ' An OData error, such as when no user is signed in, is swallowed so initialisation
            ' still returns True; _drive then keeps its previous value.
            Await EnsureDriveIdAsync()
        Catch odataException As Models.ODataErrors.ODataError
        End Try

        Return BooleanResult.TrueResult
    End Function

    Private Async Function EnsureDriveIdAsync() As Task

        _drive = Await _client.Me.Drive.GetAsync()

    End Function

    Public Async Function SignInAsync(windowHandle As IntPtr) As Task

        'This will trigger the Azure AD login window. After the user logging in with their Microsoft account and consenting to the access that the application is requesting, an authentication result will be returned.

        Try
            ' Shows the account picker even when an account is cached, so the user can switch
            ' accounts.
            Authentication = Await _clientApp.AcquireTokenInteractive(_scopes).WithParentActivityOrWindow(windowHandle).WithPrompt(Microsoft.Identity.Client.Prompt.SelectAccount).ExecuteAsync
            IsAuthorised = True
            ' The account's mail address is stored so RefreshTokenAsync can pass it to
            ' AcquireTokenSilent later.
            _importerGroup.Settings.OneDriveAccountName = CType(Await _client.Me.GetAsync(), User).Mail
        Catch ex As Exception
            Authentication = Nothing
            IsAuthorised = False

            ' State is cleared before rethrowing so bound UI sees the signed-out state.
            Throw
        End Try

    End Function

    Public Async Function CheckTokenAsync() As Task(Of BooleanResult)

        Return Await RefreshTokenAsync()

    End Function

    Public Async Function RefreshTokenAsync() As Task(Of BooleanResult)

        ' A silent request is made only when there is no token or it has already expired; a token
        ' that is still valid just marks the helper authorised.
        If Authentication Is Nothing OrElse Authentication.ExpiresOn.UtcDateTime < DateTime.UtcNow Then
            Try

                ' Silent acquisition uses the cached refresh token for the stored account name and
                ' honours the CancellationToken property.
                Authentication = Await _clientApp.AcquireTokenSilent(_scopes, _importerGroup.Settings.OneDriveAccountName).ExecuteAsync(CancellationToken.Token)
                IsAuthorised = True

            Catch ex As Exception
                'MsalUiRequiredException 
                Authentication = Nothing
                IsAuthorised = False
                ' Clearing the account name means the next silent attempt has no account hint, so
                ' the user has to sign in again.
                _importerGroup.Settings.OneDriveAccountName = Nothing

                Return New BooleanResult(ex)
                'This indicates you need to call AcquireTokenInteractive to acquire a token

            End Try
        Else
            IsAuthorised = True
        End If

        Return BooleanResult.TrueResult

    End Function
    ''' <summary>
    ''' Removes the first cached account, clears every stored token setting and re-initialises;
    ''' failures are only logged, never rethrown.
    ''' </summary>
    Public Async Function LogoutAsync() As Task

        BRDebug2.Enter()
        Try
            Dim Accounts = Await _clientApp.GetAccountsAsync
            Await _clientApp.RemoveAsync(Accounts.FirstOrDefault)


            ' Cleared after RemoveAsync, whose after-access callback rewrites the setting, so the
            ' re-initialised client app starts with an empty cache.
            _importerGroup.Settings.OneDriveToken = Nothing
            _importerGroup.Settings.OneDriveAccountName = Nothing
            _importerGroup.Settings.OneDriveTokenExpiryUtc = Nothing

            Authentication = Nothing
            IsAuthorised = False

            'It would appear that we need to re-initialise the clientApp, otherwise we still will be logged in with the cached tokens 
            Await InitialiseAsync(_importerGroup, _appName, _myriadDatabase)

        Catch ex As Exception
            BRDebug2.Append(ex)
        End Try

        BRDebug2.Leave()
    End Function

    ''' <summary>
    ''' The result is a flat list, with the folder at path first, followed by the descendant folders
    ''' in depth-first order, each carrying its own files.
    ''' </summary>
    Public Async Function GetTreeAsync(path As String, includeSubDirs As Boolean) As Task(Of ObjectResult(Of List(Of OneDriveFolder)))

        Try

            Await EnsureDriveIdAsync()

            ' An unknown path makes this request fail, and the catch below returns only the
            ' message.
            Dim driveItem As DriveItem = Await _client.Drives(_drive.Id).Root.ItemWithPath(path).GetAsync()

            Dim oodfParent As New OneDriveFolder
            oodfParent.DriveItem = driveItem
            oodfParent.Path = path

            Dim Result As New List(Of OneDriveFolder)

            Dim r As BooleanResult = Await GetDescendantFilesExAsync(oodfParent, Result, includeSubDirs)
            ' A recursion failure is passed on as the BooleanResult, with no folder list.
            If Not r.Result Then Return New ObjectResult(Of List(Of OneDriveFolder))(r)

            Return New ObjectResult(Of List(Of OneDriveFolder))(Result)
        Catch ex As Exception
            Return New ObjectResult(Of List(Of OneDriveFolder))(Nothing, ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Relies on _drive already being set and reads only the first page of children. Exceptions
    ''' from the request propagate to the caller.
    ''' </summary>
    Public Async Function FillChildFoldersAsync(folder As OneDriveFolder) As Task(Of BooleanResult)

        Dim folderChildren = Await _client.Drives(_drive.Id).Items(folder.DriveItem.Id).Children.GetAsync()

        Try
            ' With no children at all, both lists become Nothing, so callers can tell a leaf
            ' folder from one not yet filled.
            If folderChildren.Value.Count = 0 Then
                'There are no children.  This probably means there is no subfolders for this path
                folder.Folders = Nothing
                folder.Files = Nothing
            Else
                For Each item In folderChildren.Value
                    ' Only live folders are added; files are never added to Files here.
                    If item.Folder IsNot Nothing AndAlso Not IsDriveItemDeleted(item) Then

                        Dim di As New OneDriveFolder() With {.Path = item.Name, .DriveItem = item}
                        If folder.Folders Is Nothing Then folder.Folders = New List(Of OneDriveFolder)
                        folder.Folders.Add(di)

                    End If
                Next
            End If

            ' A folder whose children were all files or deleted items also ends with Folders set
            ' to Nothing.
            If folder.Folders IsNot Nothing AndAlso folder.Folders.Count = 0 Then folder.Folders = Nothing
        Catch
            Throw
        End Try

        Return BooleanResult.TrueResult
    End Function

    ''' <summary>
    ''' Lists the live subfolders directly under path, or under the drive root when path is blank,
    ''' sorted by name, with every page of the listing read.
    ''' </summary>
    Public Async Function GetChildFoldersAsync(path As String) As Task(Of ObjectResult(Of List(Of OneDriveFolder)))

        Dim Result As New ObjectResult(Of List(Of OneDriveFolder))
        Dim folderChildren As DriveItemCollectionResponse = Nothing

        Dim folderList As New List(Of DriveItem)
        Dim folderInfo As New List(Of OneDriveFolder)

        Try

            Await EnsureDriveIdAsync()

            If String.IsNullOrWhiteSpace(path) Then
                folderChildren = Await _client.Drives(_drive.Id).Items("root").Children.GetAsync()
            Else
                'Get the folders in the current view
                folderChildren = Await _client.Drives(_drive.Id).Root.ItemWithPath(path).Children.GetAsync(Nothing, _CancellationToken.Token)
            End If

            For Each item In Await ReadAllChildrenAsync(folderChildren)
                If item.Folder IsNot Nothing AndAlso Not IsDriveItemDeleted(item) Then
                    Dim itemPath As String = item.ParentReference.Path
                    ' The drive prefix is cut off after "/root:", e.g. parent
                    ' "/drive/root:/Apps/X" and name "Y" give "/Apps/X/Y"; a parent at the root,
                    ' "/drive/root:", gives "/Y".
                    Dim i As Integer = itemPath.IndexOf("/root:") + "/root:".Length

                    itemPath = itemPath.Substring(i) & "/" & item.Name

                    Dim di As New OneDriveFolder() With {.Path = itemPath, .DriveItem = item}

                    folderInfo.Add(di)

                End If
            Next
            Result.Result = folderInfo.OrderBy(Function(di) di.DriveItem.Name).ToList
            Return Result
        Catch ex As Exception
            ' On failure the result is Nothing and carries only the message. The exception is
            ' also logged.
            BRDebug2.Append(ex)
            Return New ObjectResult(Of List(Of OneDriveFolder))(Nothing, ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' rootFolder is added to outputFolders before its listing is requested, so it appears in the
    ''' output even if the request fails.
    ''' </summary>
    Public Async Function GetDescendantFilesExAsync(rootFolder As OneDriveFolder, outputFolders As List(Of OneDriveFolder), includeSubDirectories As Boolean) As Task(Of BooleanResult)

        BRDebug2.Enter($"Path: {rootFolder.Path}, subdirs={includeSubDirectories}")

        Dim children As DriveItemCollectionResponse = Nothing
        Dim br As BooleanResult = BooleanResult.TrueResult

        outputFolders.Add(rootFolder)

        Try

            children = Await _client.Drives(_drive.Id).Items(rootFolder.DriveItem.Id).Children.GetAsync(Sub(config As RequestConfiguration(Of Drives.Item.Items.Item.Children.ChildrenRequestBuilder.ChildrenRequestBuilderGetQueryParameters))
                                                                                                             ' Up to seven retries for this request, with a retry
                                                                                                             ' predicate that accepts every attempt; later pages
                                                                                                             ' read by ReadAllChildrenAsync do not carry this
                                                                                                             ' option.
                                                                                                             config.Options.Add(New RetryHandlerOption With {.MaxRetry = 7, .ShouldRetry = Function(delay As Integer, attempt As Integer, message As HttpResponseMessage) True})
                                                                                                         End Sub, _CancellationToken.Token)


            For Each child As DriveItem In Await ReadAllChildrenAsync(children)
                If IsDriveItemDeleted(child) Then
                Else

                    If child.File IsNot Nothing Then
                        Dim odf As New OneDriveFile
                        odf.DriveItem = child
                        odf.Name = child.Name
                        ' Child paths are built from the parent's Path, so the whole tree shares
                        ' the prefix passed to GetTreeAsync.
                        odf.Path = rootFolder.Path & "/" & child.Name

                        rootFolder.Files.Add(odf)

                    ElseIf child.Folder IsNot Nothing Then

                        If includeSubDirectories Then

                            Dim odf As New OneDriveFolder
                            odf.DriveItem = child
                            odf.Path = rootFolder.Path & "/" & child.Name

                            ' The recursion shares outputFolders, which gives depth-first
                            ' ordering; a subfolder's own errors are caught inside its call and
                            ' come back as a False result.
                            Dim childResult As BooleanResult = Await GetDescendantFilesExAsync(odf, outputFolders, includeSubDirectories)
                            If Not childResult.Result Then
                                br.Exception = childResult.Exception
                                br.Result = False
                                ' The first failing subfolder stops the scan of this folder and
                                ' its exception is passed up to every caller.
                                Exit For
                            End If

                        End If

                    End If
                End If
            Next

        Catch ex As Exception
            BRDebug2.Append(ex)
            br = New BooleanResult(ex)
        End Try

        BRDebug2.Leave()
        Return br
    End Function

    ''' <summary>
    ''' recycle True issues a normal Graph delete, which moves the item to the recycle bin; False
    ''' posts permanentDelete. Only OData errors are turned into a result; other exceptions
    ''' propagate, skipping the Leave call.
    ''' </summary>
    Public Async Function DeleteFileAsync(path As String, recycle As Boolean) As Task(Of BooleanResult)

        Dim dbFile As DriveItem
        Dim result As BooleanResult

        BRDebug2.Enter($"{path}, recycle={recycle}")

        Try

            dbFile = Await _client.Drives(_drive.Id).Special("AppRoot").GetAsync()

            If recycle Then
                Await _client.Drives(_drive.Id).Root.ItemWithPath(path).DeleteAsync(Nothing, _CancellationToken.Token)
            Else
                Await _client.Drives(_drive.Id).Root.ItemWithPath(path).PermanentDelete.PostAsync(Nothing, _CancellationToken.Token)
            End If

            result = BooleanResult.TrueResult
        Catch ex As ODataErrors.ODataError
            result = New BooleanResult(ex)
        End Try

        BRDebug2.Leave()
        Return result
    End Function

    ''' <summary>
    ''' Downloads to a new temp file with the same extension as path and returns its name; the
    ''' caller then owns the file. On any failure the temp file is deleted and the result carries
    ''' the exception.
    ''' </summary>
    Public Async Function DownloadFileAsync(path As String, progress As ProgressClass, cancellationToken As CancellationToken) As Task(Of StringResult)

        Dim result As StringResult = Nothing
        Dim progressStream As ReadWriteProgressStream = Nothing
        Dim tempFilename As String = GetTempFilename(IO.Path.GetExtension(path))
        Dim cancelled As Boolean = False

        ' Read progress events from the wrapping stream are forwarded as a percentage to progress,
        ' if one is given.
        Dim progressHandler = Sub(sender As Object, e As ComponentModel.ProgressChangedEventArgs)
                                  If progress IsNot Nothing Then
                                      progress.CurrentActionProgress = e.ProgressPercentage
                                  End If
                              End Sub

        Try

            ' The path is resolved to an item first because the content request is addressed by
            ' item Id.
            Dim item = Await _client.Drives(_drive.Id).Root.ItemWithPath(path).GetAsync(Nothing, cancellationToken)
            Dim driveItemStream = Await _client.Drives(_drive.Id).Items(item.Id).Content.GetAsync(Nothing, cancellationToken)

            Using driveItemStream

                Using readStream = New ReadWriteProgressStream(driveItemStream)
                    progressStream = readStream
                    AddHandler readStream.ReadProgress, progressHandler

                    Using writeStream = New FileStream(tempFilename, FileMode.Create, FileAccess.Write, FileShare.None)
                        Dim fileSize As UInt64 = CType(item.Size.Value, UInt64)
                        ' Copies in 81920-byte chunks and honours the caller's token, which is the
                        ' only limit since the HttpClient has no timeout.
                        Await readStream.CopyToAsync(writeStream, 81920, cancellationToken)
                    End Using
                End Using
            End Using

            result = New StringResult(tempFilename)

        Catch ex As TaskCanceledException
            cancelled = True
            result = New StringResult(Nothing, ex)
        Catch ex As Exception
            ' Any failure, not only cancellation, is flagged so the partial temp file is removed
            ' below.
            cancelled = True
            result = New StringResult(Nothing, ex)
        Finally
            If progressStream IsNot Nothing Then
                ' The handler is removed so the captured progress object is no longer referenced
                ' by the stream.
                RemoveHandler progressStream.ReadProgress, progressHandler
                progressStream.Dispose()
            End If
        End Try

        If cancelled Then
            Try
                ' Best effort: a delete failure, such as the file never having been created, is
                ' ignored.
                File.Delete(tempFilename)
            Catch ex As Exception
            End Try

        End If

        Return result
    End Function

    Private _Authentication As AuthenticationResult
    Public Property Authentication As AuthenticationResult
        Get
            Return _Authentication
        End Get
        Private Set(value As AuthenticationResult)
            ' Once a token exists, setting an equal one raises nothing; while _Authentication is
            ' Nothing every assignment raises, including Nothing. IsAuthorised is announced too,
            ' although its value is set separately by the callers.
            If _Authentication Is Nothing OrElse Not _Authentication.Equals(value) Then
                _Authentication = value
                NotifyPropertyChanged("Authentication")
                NotifyPropertyChanged("IsAuthorised")
            End If
        End Set
    End Property

    Private _IsAuthorised As Boolean
    Public Property IsAuthorised As Boolean
        Get
            Return _IsAuthorised
        End Get
        Private Set(value As Boolean)
            ' Raises only on an actual change, so repeated refreshes with a valid token do not
            ' spam listeners.
            If Not _IsAuthorised.Equals(value) Then
                _IsAuthorised = value
                NotifyPropertyChanged("IsAuthorised")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The items of every page of a children listing: the next-page link is followed until the
    ''' last page.
    ''' </summary>
    Private Async Function ReadAllChildrenAsync(page As DriveItemCollectionResponse) As Task(Of List(Of DriveItem))
        ' The first page is the response already fetched by the caller; further pages are
        ' requested only while a next link is present.
        Dim allChildren As New List(Of DriveItem)(page.Value)
        While Not String.IsNullOrEmpty(page.OdataNextLink)
            ' WithUrl replaces the whole request URL with the next link, so the "root" item in the
            ' builder does not decide which page is fetched.
            page = Await _client.Drives(_drive.Id).Items("root").Children.WithUrl(page.OdataNextLink).GetAsync(Nothing, _CancellationToken.Token)
            allChildren.AddRange(page.Value)
        End While
        Return allChildren
    End Function

#Region "Disposal"
    Private disposedValue As Boolean

    ''' <summary>
    ''' Only the HttpClient is released; later calls make the Graph client fail, because it sends
    ''' through that HttpClient.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not disposedValue Then
            If disposing Then _httpClient?.Dispose()
            disposedValue = True
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in 'Dispose(disposing As Boolean)' method
        Dispose(disposing:=True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#Region "INotifyPropertyChanged"

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' PropertyChanged is raised on whichever thread changes the property, which after an await may
    ''' not be the UI thread.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub
#End Region

End Class
