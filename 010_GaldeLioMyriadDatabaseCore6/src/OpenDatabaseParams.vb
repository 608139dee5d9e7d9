''' <summary>
''' Carries five Boolean options: the constructor sets two, and callers assign the other three
''' through their properties.
''' </summary>
Public Class OpenDatabaseParams
    Public Sub New(ByVal fullOpen As Boolean, ByVal silentMode As Boolean)
        Me.FullOpen = fullOpen
        Me.SilentMode = silentMode
    End Sub

    Public Property FullOpen As Boolean
    Public Property SilentMode As Boolean
    ''' <summary>
    ''' This property and the two below it are not set by the constructor, so they stay False until
    ''' assigned.
    ''' </summary>
    Public Property WaitForDatabaseUpgradeCompleted As Boolean
    Public Property LogDelaysToConsole As Boolean
    Public Property BypassScheduleDefaultCreation As Boolean
End Class
