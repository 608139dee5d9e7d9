''' <summary>
''' Holds debug settings in public, mutable fields, filled either one by one after the empty
''' constructor or by three constructors that each set a growing subset.
''' </summary>
Public Class DebugConfig
    Public CustomFilePart As String
    Public CommandLineArgs As List(Of String)
    Public ForceDebugMode As DebugMode?
    Public DebugFilesPath As String
    Public AppDebugFilesSubDirectory As String
    ''' <summary>
    ''' No constructor sets this or AsynchronousWriteMode, so both stay False unless assigned
    ''' directly.
    ''' </summary>
    Public LogToConsole As Boolean
    Public AsynchronousWriteMode As Boolean
    Public SuppressAllMessages As Boolean
    ''' <summary>
    ''' Leaves every field at its default: strings, the list and ForceDebugMode are Nothing, and the
    ''' Booleans are False.
    ''' </summary>
    Public Sub New()

    End Sub
    Public Sub New(customFilePart As String, commandLineArgs As List(Of String), forceDebugMode As DebugMode?, debugFilesPath As String)
        Me.CustomFilePart = customFilePart
        Me.CommandLineArgs = commandLineArgs
        Me.ForceDebugMode = forceDebugMode
        Me.DebugFilesPath = debugFilesPath
    End Sub
    ''' <summary>
    ''' Sets the same four fields plus SuppressAllMessages; AppDebugFilesSubDirectory stays Nothing.
    ''' </summary>
    Public Sub New(customFilePart As String, commandLineArgs As List(Of String), forceDebugMode As DebugMode?, debugFilesPath As String, suppressAllMessages As Boolean)
        Me.CustomFilePart = customFilePart
        Me.CommandLineArgs = commandLineArgs
        Me.ForceDebugMode = forceDebugMode
        Me.DebugFilesPath = debugFilesPath
        Me.SuppressAllMessages = suppressAllMessages
    End Sub
    ''' <summary>
    ''' The only constructor that sets AppDebugFilesSubDirectory.
    ''' </summary>
    Public Sub New(customFilePart As String, commandLineArgs As List(Of String), forceDebugMode As DebugMode?, debugFilesPath As String, appDebugFilesSubDirectory As String, suppressAllMessages As Boolean)
        Me.CustomFilePart = customFilePart
        Me.CommandLineArgs = commandLineArgs
        Me.ForceDebugMode = forceDebugMode
        Me.DebugFilesPath = debugFilesPath
        Me.AppDebugFilesSubDirectory = appDebugFilesSubDirectory
        Me.SuppressAllMessages = suppressAllMessages
    End Sub
End Class
