' Status report for a playout application, extending ApplicationStatusBase with the media engine
' type, the remote engine connection state, a support expiry string and one StationStatus per
' station. Enum properties use StringEnumConverter, so JSON shows their names rather than numbers.
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6.Connections.Responses
Imports GaldeLio.MyriadDatabaseCore6
Imports System.ComponentModel.DataAnnotations
Imports GaldeLio.MyriadMediaEngineCore6
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Converters

Namespace Connections.Api

  Public Class PlayoutApplicationStatus
    Inherits ApplicationStatusBase

    ''' <summary>
    ''' Gets or sets the Media Engine type: Local or Remote or Unknown.
    ''' </summary>
    <EnumDataType(GetType(MyriadMediaEngineCore6.MediaEngine.PlayerTypeEnum))>
    <JsonConverter(GetType(StringEnumConverter))>
    Public Property MediaEngineType As MyriadMediaEngineCore6.MediaEngine.PlayerTypeEnum

    ''' <summary>
    ''' Gets or sets the connection status to the remote media engine
    ''' </summary>
    <EnumDataType(GetType(ConnectionStateEnum))>
    <JsonConverter(GetType(StringEnumConverter))>
    Public Property RemoteMediaEngineConnectionState As ConnectionStateEnum

    ''' <summary>
    ''' Starts as an empty list, so callers can add stations without a null check, and it serializes
    ''' as an empty array when none are added.
    ''' </summary>
    Public Property Stations As New List(Of StationStatus)

    ''' <summary>
    ''' Gets or sets the status of the support contract
    ''' </summary>
    Public Property SupportExpiryStatus As String

#Region "constructors"

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Both failure constructors hand the exception, and optionally a message, to the base class,
    ''' which decides how they are recorded.
    ''' </summary>
    Public Sub New(ex As Exception)
      MyBase.New(ex)
    End Sub

    Public Sub New(failMessage As String, ex As Exception)
      MyBase.New(failMessage, ex)
    End Sub

#End Region


    Public Class StationStatus

      Public Property StationName As String
      Public Property StationId As Integer

      <EnumDataType(GetType(MyriadDatabaseCore6.OnAirControl.StatusEnum))>
      <JsonConverter(GetType(StringEnumConverter))>
      Public Property OnAirStatus As MyriadDatabaseCore6.OnAirControl.StatusEnum


      <EnumDataType(GetType(DbCoreShared.QaeModeEnum))>
      <JsonConverter(GetType(StringEnumConverter))>
      Public Property QaeCurrentMode As DbCoreShared.QaeModeEnum

      Public Property QaeCurrentItemInformation As String

      ''' <summary>
      ''' Nullable, so a missing start time stays Nothing rather than a default date.
      ''' </summary>
      Public Property QaeCurrentItemStartTimeUtc As Date?
      Public Property QaeHasDatabaseConnectionIssue As Boolean

    End Class

  End Class

End Namespace
