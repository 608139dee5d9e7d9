Option Explicit On
Option Strict On
Option Infer On

Imports GaldeLio.MyriadDatabaseCore6.ImporterGroups

''' <summary>
''' Lifecycle: StartupAsync receives the group and database, then come the file checks and
''' downloads, and ShutdownAsync ends it.
''' </summary>
Public Interface IImportSource

    Event GotNewFilesCompleted(sender As Object, e As ImporterNewFilesEventArgs)

    '/// A source 6.8 will be attached to an ImporterGroup automatically
    Property ImporterGroup As ImporterGroup
    ''' <summary>
    ''' Returns no value; GotNewFilesCompleted is the member here that carries new-file results.
    ''' </summary>
    Function GetNewFilesAsync() As Task
    Function DownloadFileAsync(fileInfo As ImporterGroup.FileInformation, cancellationToken As Threading.CancellationToken) As Task

    ''' <summary>
    ''' Will be called when all downloads have completed
    ''' </summary>
    ''' <returns>False on failure</returns>
    Function DoPostImportAsync(fileInfo As ImporterGroup.FileInformation) As Task(Of Boolean)
    Function StartupAsync(group As ImporterGroup, database As MyriadDatabase) As Task(Of Common6.BooleanResult)
    Function ShutdownAsync() As Task
    ''' <summary>
    ''' Begin and End are a pair around one source check.
    ''' </summary>
    Function BeginSourceCheckAsync() As Task
    Function EndSourceCheckAsync() As Task
End Interface
