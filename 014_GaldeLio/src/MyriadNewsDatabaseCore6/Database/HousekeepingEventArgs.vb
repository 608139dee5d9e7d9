' Carries the details of one housekeeping step as event data: the news item type, an integer
' category, an action text and an optional exception, all set once by the constructor and then
' read-only.
Imports GaldeLio.MyriadDatabaseCore6.News.Enums

Namespace MyriadNewsDatabaseCore6.Database
    Public Class HousekeepingEventArgs
        Inherits EventArgs

        Private _ItemType As NewsItemTypeEnum
        Private _Category As Integer
        Private _Action As String
        Private _Exception As Exception


        Public ReadOnly Property ItemType As NewsItemTypeEnum
            Get
                Return _ItemType
            End Get
        End Property

        Public ReadOnly Property Category As Integer
            Get
                Return _Category
            End Get
        End Property


        Public ReadOnly Property Action As String
            Get
                Return _Action
            End Get
        End Property

        ''' <summary>
        ''' Nothing unless the caller passed an exception to the constructor.
        ''' </summary>
        Public ReadOnly Property Exception As Exception
            Get
                Return _Exception
            End Get
        End Property

        ''' <summary>
        ''' The exception parameter defaults to Nothing, so a step with no error needs only the
        ''' first three arguments.
        ''' </summary>
        Public Sub New(itemType As NewsItemTypeEnum, category As Integer, action As String, Optional exception As Exception = Nothing)
            Me._ItemType = itemType
            Me._Category = category
            Me._Action = action
            Me._Exception = exception
        End Sub
    End Class
End Namespace
