' Carries the options for reading log items' media attributes: a UTC date range, an optional
' required status, and three include flags that start False.
Imports GaldeLio.MyriadDatabaseCore6.MyriadDatabaseCommands

Public Class ReadLogItemsMediaAttributesParams

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Sets only the dates and status, so the include flags keep their False defaults until set
    ''' afterwards.
    ''' </summary>
    Public Sub New(startDateUtc As Date, endDateTimeUtc As Date, requiredItemStatus As LogItemStatusEnum?)
        Me.StartDateUtc = startDateUtc
        Me.EndDateTimeUtc = endDateTimeUtc
        Me.RequiredItemStatus = requiredItemStatus
    End Sub

    Public Property StartDateUtc As Date
    Public Property EndDateTimeUtc As Date
    Public Property IncludeSequences As Boolean = False
    Public Property IncludeTitling As Boolean = False
    Public Property IncludeMediaId As Boolean = False
    ''' <summary>
    ''' Nullable, so Nothing means no status was given.
    ''' </summary>
    Public Property RequiredItemStatus As LogItemStatusEnum?

End Class
