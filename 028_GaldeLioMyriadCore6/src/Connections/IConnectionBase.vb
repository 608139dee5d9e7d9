' Declares what a connection object offers: listing and opening a database, opening a station,
' joining a given playout location or the on-air one, and logging in by password, one-time code or
' access token, then disconnecting, closing and logging out. Results come back in wrapper types
' (BooleanResult, ObjectResult, VoidResult), most of them inside Tasks. The Partial Interface
' declaration in ReadContactsParams.vb adds nested types to this same interface.
Imports GaldeLio.Common6
Imports GaldeLio.Common6.EnumFunctions
Imports GaldeLio.MyriadCore6.Connections.PlayoutConnection

Namespace Connections
    Namespace RES

        Public Interface IConnectionBase

            Function ReadDatabases() As ObjectResult(Of List(Of DatabaseDescription))

            Function OpenDatabase(ByVal dbName As String) As Task(Of BooleanResult)

            Function GetDatabaseDescription() As ObjectResult(Of DatabaseDescription)

            Function OpenStation(ByVal stationId As Integer) As Task(Of BooleanResult)

            Sub CloseStation()

            Sub CloseDatabase()

            Function ConnectToPlayout(ByVal locationId As Integer) As Task(Of ObjectResult(Of Responses.ConnectResultEnum))

            Function ConnectToOnAirPlayout() As Task(Of ObjectResult(Of Responses.ConnectResultEnum))

            Function DisconnectFromPlayout() As Task(Of BooleanResult)

            Function Login(ByVal userName As String, ByVal password As String) As Task(Of BooleanResult)

            Function LoginWithApplicationType(ByVal userName As String, ByVal password As String, ByVal appType As ClientApplicationTypeEnum) As Task(Of BooleanResult)

            ''' <summary>
            ''' Login result for the one-time-code route: the Boolean outcome and the optional
            ''' exception come from BooleanResult, and ReconnectKey is an extra string that stays
            ''' Nothing until an implementation sets it.
            ''' </summary>
            Class LoginWithOTPCodeResult
                Inherits BooleanResult


                Public Property ReconnectKey As String

                Public Sub New()
                End Sub

                Public Sub New(result As Boolean)
                    MyBase.New(result)
                End Sub

                Public Sub New(result As Boolean, ex As Exception)
                    MyBase.New(result, ex)
                End Sub

            End Class

            Function LoginWithOTPCode(ByVal userName As String, ByVal password As String, userCode As String, appType As ClientApplicationTypeEnum) As Task(Of LoginWithOTPCodeResult)

            Function LoginWithBRAccessToken(ByVal accessToken As String, ByVal appType As ClientApplicationTypeEnum) As Task(Of BooleanResult)

            Function Logout() As VoidResult

        End Interface

    End Namespace

End Namespace
