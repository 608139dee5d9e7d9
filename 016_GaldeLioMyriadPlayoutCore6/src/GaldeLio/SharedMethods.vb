Imports GaldeLio.MyriadPlayoutCore6
Imports System.IO
Imports System.Management

Namespace Global.GaldeLio
Public Class SharedMethods


    ''' <summary>
    ''' Returns True when the folder exists afterwards, whether it was just created or already
    ''' there. Every failure is reported through ReportError and returns False. Creating a folder
    ''' also creates any missing parent folders.
    ''' </summary>
    Public Shared Function CreateDirectory(directory As String, Optional silentMode As Boolean = False) As Boolean
        ' Each return path below calls ExitMethod exactly once, so any new early return must keep
        ' EnterMethod and ExitMethod paired.
        EnterMethod(String.Format("Directory='{0}',SilentMode={1}", directory, silentMode.ToString()))
        ' Only one trailing backslash is removed. A lone "\" becomes empty and is rejected, while
        ' "C:\" becomes "C:", which Directory.Exists reads as the current folder on that drive.
        ' Directory must not be Nothing, because EndsWith runs outside any Try.
        If directory.EndsWith("\") Then
            directory = directory.Substring(0, directory.Length - 1)
        End If
        If directory = "" Then
            ExitMethod("No Directory specified (post removal of any trailing \)")
            Return False
        End If
        Try
            If IO.Directory.Exists(directory) Then
                ExitMethod("Directory already exists")
                Return True
            End If
        Catch ex As Exception
            ReportError(String.Format("checking to see if the folder '{0}' exists", directory), ex, silentMode, False)
            ExitMethod()
            Return False
        End Try

        Try
            Append("Need to create folder", DebugMode.Information, DebugIndent.None)
            Dim d As DirectoryInfo = IO.Directory.CreateDirectory(directory)
            If d Is Nothing Then
                ExitMethod("Really not sure what happened then, somehow a nothing was returned from CreateDirectory")
                Return False
            End If
            ExitMethod("Success")
            Return True
        Catch ex As Exception
            ReportError(String.Format("checking to see if the folder '{0}' exists", directory), ex, silentMode, False)
            ExitMethod()
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The path comes back unchanged when it is blank, already starts with "\\", is not on a
    ''' matching drive, or when the WMI query fails. Example: with Z: matched, "Z:\Music\a.mp3"
    ''' becomes that drive's ProviderName followed by "\Music\a.mp3".
    ''' </summary>
    Public Shared Function ConvertFilePathToUncPathEx(filePath As String, silentMode As Boolean) As String
        If String.IsNullOrWhiteSpace(filePath) Then Return filePath
        If Left(filePath, 2) = "\\" Then Return filePath 'short circuit, already UNC

        'if we have a local hard drive, this will be just the drive letter, but if the file is on a network drive, we seem to get the UNC path to the server itself (i.e \\storage) :(
        Dim drive = IO.Path.GetPathRoot(filePath).Replace("\", "")

        Try
            Using w As New WMIHelper()
                For Each disk As ManagementBaseObject In w.Search("SELECT DriveType, Caption, ProviderName FROM Win32_LogicalDisk")
                    ' DriveType comes back boxed as an unsigned 32-bit value, and Object.Equals
                    ' only matches the same boxed type. The literal must stay 4UI, because a plain
                    ' 4 would never match.
                    If Object.Equals(disk("DriveType"), 4UI) Then
                        Dim caption = disk("Caption")
                        ' A matching drive with no ProviderName stops the search, and the path is
                        ' returned as given.
                        If Not caption Is Nothing AndAlso drive.Equals(caption.ToString(), StringComparison.InvariantCultureIgnoreCase) Then

                            'Getting the ProviderName property threw exceptions in our tests???
                            If disk("ProviderName") Is Nothing Then Exit For
                            Dim uncPath = disk("ProviderName").ToString()
                            Return filePath.Replace(drive, uncPath)
                        End If
                    End If
                Next
            End Using
            Return filePath
        Catch ex As Exception
            'unable to use WMI for some reason, arbitrarily return the original string
            ReportError(Nothing, String.Format("checking the file path '{0}' to see if it is on a network drive", filePath), ex, silentMode, False)
            Return filePath
        End Try
    End Function


End Class

Public Class WMIHelper
    Implements IDisposable
    ''' <summary>
    ''' Everything added here is disposed together when the helper is disposed. Objects handed out
    ''' by Search stay usable only until then.
    ''' </summary>
    Private _items As New List(Of IDisposable)
    Private _searcher As ManagementObjectSearcher
    Public Function Add(Of T As IDisposable)(disposable As T) As T
        _items.Add(disposable)
        Return disposable
    End Function
    ''' <summary>
    ''' One searcher is created lazily and reused, and each call only replaces its query. The result
    ''' is lazy, so nothing is queried until it is enumerated, and it must be enumerated before the
    ''' helper is disposed.
    ''' </summary>
    Public Function Search(query As String) As IEnumerable(Of ManagementBaseObject)
        If _searcher Is Nothing Then
            _searcher = Add(New ManagementObjectSearcher())
        End If
        _searcher.Query = New ObjectQuery(query)
        Return EnumerateCollection(_searcher.Get())
    End Function

#Region "IDisposable Support (disposal at the end of the WMIHelper)"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Overloads Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' Reverse order disposes each result before the enumerator, and the enumerator
                ' before the collection it came from.
                For Each item As IDisposable In Enumerable.Reverse(_items)
                    Try
                        ' ManagementBaseObject declares its own Dispose, which releases the
                        ' underlying WMI object. Calling it through the typed reference makes that
                        ' version run.
                        Dim mbo = TryCast(item, ManagementBaseObject)
                        If mbo IsNot Nothing Then
                            mbo.Dispose()
                        Else
                            item.Dispose()
                        End If
                    Catch ex As Exception
                        'we're not allowed to throw exceptions during dispose
                    End Try
                Next
            End If

            Try
                _searcher.Dispose()
                _searcher = Nothing
            Catch ex As Exception
                'we're not supposed to let exceptions escape from dispose
            End Try
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
    End Sub
#End Region


#Region "Tame the ManagementObjectCollection"
    ' This can use Extension methods if we are a Module, but since classes are better for Dispose semantics, we need another way to get auto-disposal to work with the IEnumerable<ManagementBaseObject> result
    ' Therefore, we will make a generator that produces it from the original collection in a way as to "pack" the ManagementBaseObject disposables into the WMI helper
    '
    '  Basically, this allows for this syntax: 
    '          for each item as managementbaseobject in helper.search(SELECT * FROM Win32_BootConfiguration")
    ' without needing any other disposal or cleanup.
    ' Kind of "deferred disposal process" create disposables as they are iterated, but defer the Dispose process until we exit the helper object
    Public Iterator Function EnumerateCollection(collection As ManagementObjectCollection) As IEnumerable(Of ManagementBaseObject)
        ' This runs on the first MoveNext, not when Search returns, because the body of an
        ' Iterator function is deferred.
        Add(collection)
        Dim enumerator As ManagementObjectCollection.ManagementObjectEnumerator = Add(collection.GetEnumerator())
        Dim result As ManagementBaseObject
        Do While enumerator.MoveNext()
            result = Add(enumerator.Current)
            Yield result
        Loop
    End Function

#End Region

End Class

End Namespace
