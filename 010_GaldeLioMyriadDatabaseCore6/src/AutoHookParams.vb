' How an auto-hook item is filled: the station defaults (AutoHooks.Defaults), a clock's start hook,
' and the copy each LiveAutoHook log item keeps as JSON in its first information string.
Public Class AutoHookParams

    ''' <summary>
    ''' The order in which hooks are taken from the coming items. The numbers are stored in the
    ''' settings and in imported log lines.
    ''' </summary>
    Public Enum SelectionModeEnum
        [Next] = 1
        Random = 2
        NextReverse = 3
    End Enum

    Public Property NumberItems As Integer = 3
    Public Property NumberHours As Integer = 1
    Public Property SelectionMode As SelectionModeEnum = SelectionModeEnum.Next
    Public Property StartMediaId As Integer
    Public Property SeparatorMediaId As Integer
    Public Property EndMediaId As Integer
    Public Property AlternateMediaId As Integer
    Public Property StopAtNextHook As Boolean = True
    Public Property LiveMode As Boolean

End Class
