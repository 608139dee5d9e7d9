' Gives MyriadMedia a lazily created ILM client, built from the ILM credentials kept in the
' database's credential storage. EnsureIlmClientAsync creates and checks the client in the shared
' _IlmClient field, and clears the field on any failure so the next call starts again.
' RequestIlmUserInfoAsync runs it first and then reads the account details, returning errors as
' failed results instead of throwing them.
#Region "Option Statements"

Option Strict On
Option Explicit On

#End Region

#Region "Imports Statements"

Imports System.Collections.Concurrent
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Linq.Expressions
Imports System.Net.Mime.MediaTypeNames
Imports System.Web
Imports Azure
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Resources
Imports GaldeLio.Common6.WindowsFileEncryption
Imports GaldeLio.Directory6
Imports GaldeLio.IlmClient
Imports GaldeLio.Licensing6
Imports GaldeLio.MyriadDatabaseCore6.Media
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPublicData.Core
Imports GaldeLio.MyriadPublicData.Core.DataContracts
Imports GaldeLio.SmoothStream6.MyriadScriptConverter


#End Region

#Region "Partial Class MyriadMedia"

Partial Public Class MyriadMedia
    Implements IMedia, INotifyPropertyChanged

#Region "Credentials Management"

    ''' <summary>
    ''' Returns a true result once _IlmClient is ready; a client kept from an earlier call is reused
    ''' without another check.
    ''' </summary>
    Private Async Function EnsureIlmClientAsync() As Task(Of BooleanResult)

        Try
            If _IlmClient Is Nothing Then
                Dim response = Await _MyriadDatabase.CredentialsStorage.ReadDatabaseCredentialsAsync(Credentials.CredentialTypeEnum.ILM, True)

                ' Only the first stored ILM credential is used, and the cast expects the username,
                ' password and client-secret kind.
                Dim credential As Credentials.UsernamePasswordClientSecretCredential = CType(response?.Result?.FirstOrDefault, Credentials.UsernamePasswordClientSecretCredential)


                _IlmClient = Client.BuildDefault(
                    New IlmCredentials With {.Username = credential.Username,
                                                                            .Password = credential.Password,
                                                                            .ClientSecret = credential.ClientSecret})


                ' A user-info request serves as a connection test; a Nothing reply means the
                ' credentials were not accepted, so the client is dropped.
                Dim userInfo = Await _IlmClient.UserInfoAsync

                If userInfo Is Nothing Then
                    _IlmClient = Nothing
                    Return New BooleanResult(False, My.Resources.MediaSourceResources.CouldNotConnectToILikeMusicWithCurrentCredentialsFailedText)
                End If
            End If
        Catch ex As Exception
            ' Clearing the field stops a half-built or unchecked client from being reused by later
            ' calls.
            _IlmClient = Nothing
            Dim msg = ReportError(My.Resources.MediaSourceResources.CreatingILikeMusicClientErrorText, ex, True, False)
            Return New BooleanResult(False, msg)
        End Try

        Return BooleanResult.TrueResult
    End Function


    Public Async Function RequestIlmUserInfoAsync(ct As System.Threading.CancellationToken) As Task(Of ObjectResult(Of IlmClient.UserInfo))

        Dim initResult = Await EnsureIlmClientAsync()

        If Not initResult.Result Then Return New ObjectResult(Of IlmClient.UserInfo)(initResult)

        Dim userInfo As IlmClient.UserInfo = Nothing

        Try
            ' Unlike the check in EnsureIlmClientAsync, this request passes on the caller's
            ' cancellation token.
            userInfo = Await _IlmClient.UserInfoAsync(ct)

            ' An empty reply becomes a failed result with a message, not a success holding
            ' Nothing.
            If userInfo Is Nothing Then Return New ObjectResult(Of IlmClient.UserInfo)(Nothing, My.Resources.DatabaseResources.NoIlmUserInformationFoundText)

            Return New ObjectResult(Of IlmClient.UserInfo)(userInfo)

        Catch ex As Exception
            ' Errors, including cancellation, are reported and returned as a failed result instead
            ' of rethrown.
            Dim msg = ReportError(My.Resources.MediaSourceResources.GettingILikeMusicUserInfoErrorText, ex, True, False)
            Return New ObjectResult(Of IlmClient.UserInfo)(Nothing, msg)
        End Try

    End Function

#End Region


End Class

#End Region
