Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6.Connections
Imports GaldeLio.MyriadDatabaseCore6

Namespace Connections.SignalR
''' <summary>
''' A class representing a remote client connection over SignalR
''' </summary>
Partial Public Class ResClient
    Inherits RemoteClientConnectionBase

    ''' <summary>
    ''' 60 * 60 = 3600 seconds, or one hour. This is used both as the registry fallback and as the
    ''' field's initial value.
    ''' </summary>
    Private Const DOWNLOAD_TIMEOUT_SECONDS As Integer = 60 * 60

    Private Const UPLOAD_TIMEOUT_SECONDS As Integer = 60 * 60

#Region "Public Constructors"
    ''' <summary>
    ''' Creates a new instance of the connection
    ''' </summary>
    ''' <param name="applicationType"></param>
    Public Sub New(applicationType As ClientApplicationTypeEnum)
        ' MyBase.New must be the first statement, so the base setup runs before these connection
        ' settings are applied.
        MyBase.New(applicationType)

        AutoLogin = False
        ClientConnectionType = ClientConnectionTypeEnum.RemoteEditServer
        ConnectingViaRESProxy = True

        ' Set this optional value, if it's set.
        Dim DownloadTimeoutSeconds As Integer = BRRegistry.ReadDWord(BRRegistry.HiveConstants.HKEY_LOCAL_MACHINE, SharedSettings.SharedHkcuRegistryKeyBase & "\RemoteClient", "DownloadTimeoutSeconds", DOWNLOAD_TIMEOUT_SECONDS)
        ' A stored value of zero or less is ignored, leaving the one-hour default from the field
        ' initializer. When the key is absent, the constant is returned and the setter sees no
        ' change, so no notification is raised.
        If DownloadTimeoutSeconds > 0 Then DownloadTimeout = TimeSpan.FromSeconds(DownloadTimeoutSeconds)

        ' Set this optional value, if it's set.
        Dim UploadTimeoutSeconds As Integer = BRRegistry.ReadDWord(BRRegistry.HiveConstants.HKEY_LOCAL_MACHINE, SharedSettings.SharedHkcuRegistryKeyBase & "\RemoteClient", "UploadTimeoutSeconds", UPLOAD_TIMEOUT_SECONDS)
        ' Same rule as the download timeout. A value of 0 or below keeps the one-hour default.
        If UploadTimeoutSeconds > 0 Then UploadTimeout = TimeSpan.FromSeconds(UploadTimeoutSeconds)

    End Sub
#End Region

#Region "Public Properties"
    ''' <summary>
    ''' In Visual Basic this initializer runs right after MyBase.New, so the constructor's registry
    ''' value always overwrites it.
    ''' </summary>
    Private _DownloadTimeout As TimeSpan = TimeSpan.FromSeconds(DOWNLOAD_TIMEOUT_SECONDS)

    ''' <summary>
    ''' Gets or sets the amount of time the file download is allowed to take
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property DownloadTimeout As TimeSpan
        Get
            Return _DownloadTimeout
        End Get
        Set(value As TimeSpan)
            ' This skips PropertyChanged when the value is unchanged, for example when the
            ' constructor assigns the same one-hour default.
            If _DownloadTimeout.Equals(value) Then Return

            _DownloadTimeout = value
            NotifyPropertyChanged("DownloadTimeout")
        End Set
    End Property

    Private _UploadTimeout As TimeSpan = TimeSpan.FromSeconds(UPLOAD_TIMEOUT_SECONDS)

    ''' <summary>
    ''' Gets or sets the amount of time the file upload is allowed to take
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property UploadTimeout As TimeSpan
        Get
            Return _UploadTimeout
        End Get
        Set(value As TimeSpan)
            If _UploadTimeout.Equals(value) Then Return

            _UploadTimeout = value
            NotifyPropertyChanged("UploadTimeout")
        End Set
    End Property
#End Region

#Region "Public Functions"

    ''' <summary>
    ''' Asynchronously restores a full set of Clock Assignments to the database, either from the Default Clock Assignments, or a
    ''' a previous set of Clock Assignments, with the specified reference.
    ''' </summary>
    ''' <param name="setReference">An integer value of the unique reference of a set of Clock Assignments.</param>
    ''' <returns>A Boolean result containing True if the process was successful. Otherwise, fail information.</returns>
    ''' <remarks></remarks>
    Public Async Function RestoreClockAssignmentSetAsync(stationId As Integer, setReference As Integer) As Task(Of BooleanResult)
        ' With no hub proxy, the call returns a fail result without contacting the server.
        If _HubProxy Is Nothing Then Return New BooleanResult With {.FailMessage = Localisation.My.Resources.GeneralResources.NotConnectedText}
        ' For an Integer, "= Nothing" is the same as "= 0". Only a zero reference is rejected
        ' here, and negative values are still sent to the server.
        If setReference = Nothing Then Return New BooleanResult With {.FailMessage = My.Resources.PlayoutStringResources.InvalidClockAssignmentSetText}

        Try
            ' The hub method name is matched by string at run time. Renaming it on either side
            ' fails only when called, not at compile time.
            Return Await _HubProxy.Invoke(Of BooleanResult)("RestoreClockAssignmentSet", stationId, setReference)

        Catch ex As Exception
            Dim FailMessage As String = ReportError("deleting the Clock Assignment set from the remote connection", ex, True, False)
            Return New BooleanResult(False, ex) With {.FailMessage = FailMessage}

        End Try
    End Function

    ''' <summary>
    ''' Asynchronously reads a set of Station Rules over the remote connection.
    ''' </summary>
    ''' <param name="rulesReference">An integer value of the reference of the Station Rules to read.</param>
    ''' <returns>Either the Station Rules, if read successfully. Otherwise fail information.</returns>
    ''' <remarks></remarks>
    Public Async Function ReadStationRulesAsync(rulesReference As Integer) As Task(Of ObjectResult(Of MyriadDatabaseCore6.Schedule.Rules.StationRules))
        If _HubProxy Is Nothing Then Return New ObjectResult(Of MyriadDatabaseCore6.Schedule.Rules.StationRules) With {.FailMessage = Localisation.My.Resources.GeneralResources.NotConnectedText}
        ' Unlike the other reference checks, this one rejects both zero and negative references
        ' before calling the server.
        If rulesReference <= 0 Then Return New ObjectResult(Of MyriadDatabaseCore6.Schedule.Rules.StationRules) With {.FailMessage = My.Resources.PlayoutStringResources.InvalidStationRulesReferenceText}

        Try
            Return Await _HubProxy.Invoke(Of ObjectResult(Of MyriadDatabaseCore6.Schedule.Rules.StationRules))("ReadStationRules", rulesReference)

        Catch ex As Exception
            Dim FailMessage As String = ReportError("reading the Station Rules from the remote connection", ex, True, False)
            Return New ObjectResult(Of MyriadDatabaseCore6.Schedule.Rules.StationRules)(FailMessage, ex)

        End Try
    End Function

    ''' <summary>
    ''' Reads information over the remote connection about all of the available Station Rules.
    ''' </summary>
    ''' <returns>An object result with the information about the available Station Rules, if read successfully. Otherwise fail information.</returns>
    ''' <remarks></remarks>
    Public Async Function ReadStationRulesInformationAsync(stationId As Integer, includeDeleted As Boolean) As Task(Of ObjectResult(Of List(Of MyriadDatabaseCore6.Schedule.Rules.StationRulesInformation)))
        If _HubProxy Is Nothing Then Return New ObjectResult(Of List(Of MyriadDatabaseCore6.Schedule.Rules.StationRulesInformation)) With {.FailMessage = Localisation.My.Resources.GeneralResources.NotConnectedText}

        Try
            ' The includeDeleted flag is passed straight through. Whether deleted rules appear in
            ' the list depends only on the server's handling of it.
            Return Await _HubProxy.Invoke(Of ObjectResult(Of List(Of MyriadDatabaseCore6.Schedule.Rules.StationRulesInformation)))("ReadAllStationRulesInformation", stationId, includeDeleted)

        Catch ex As Exception
            Dim FailMessage As String = ReportError("reading the Station Rules information from the remote connection", ex, True, False)
            Return New ObjectResult(Of List(Of MyriadDatabaseCore6.Schedule.Rules.StationRulesInformation))(FailMessage, ex)

        End Try
    End Function

    ''' <summary>
    ''' Writes a set of Station Rules over the remote connection.
    ''' </summary>
    ''' <param name="rules">The set of Station Rules to write.</param>
    ''' <param name="flags">Flags which control how the Rules are written.</param>
    ''' <returns>An integer result containing the database reference of the written Rules, if written successfully. Otherwise fail information.</returns>
    ''' <remarks></remarks>
    Public Async Function WriteStationRulesAsync(rules As MyriadDatabaseCore6.Schedule.Rules.StationRules, flags As MyriadDatabaseCore6.Schedule.Storage.WriteFlags) As Task(Of IntegerResult)
        ' The rules and flags are sent without local checks, and a Nothing rules object is passed
        ' to the hub as is.
        If _HubProxy Is Nothing Then Return New IntegerResult With {.FailMessage = Localisation.My.Resources.GeneralResources.NotConnectedText}

        Try
            Return Await _HubProxy.Invoke(Of IntegerResult)("WriteStationRulesWithFlags", rules, flags)

        Catch ex As Exception
            Dim FailMessage As String = ReportError("writing the Station Rules to the remote connection", ex, True, False)
            ' On failure, the integer value is 0, so callers should test the result's success
            ' rather than treat 0 as a reference.
            Return New IntegerResult(0, ex) With {.FailMessage = FailMessage}

        End Try
    End Function

    ''' <summary>
    ''' Asynchronously sets the default Station Rules over the remote connection.
    ''' </summary>
    ''' <param name="stationId">The integer database reference of the Station.</param>
    ''' <param name="rulesReference">The integer database reference of the Station Rules.</param>
    ''' <returns>A Boolean result containing True if set successfully. Otherwise fail information.</returns>
    ''' <remarks></remarks>
    Friend Async Function SetStationRulesAsDefaultAsync(stationId As Integer, rulesReference As Integer) As Task(Of BooleanResult)
        If _HubProxy Is Nothing Then Return New BooleanResult With {.FailMessage = Localisation.My.Resources.GeneralResources.NotConnectedText}
        ' As above, "= Nothing" on an Integer tests for zero only. Negative references are passed
        ' on to the hub.
        If rulesReference = Nothing Then Return New BooleanResult With {.FailMessage = My.Resources.PlayoutStringResources.InvalidStationRulesText}

        Try
            Return Await _HubProxy.Invoke(Of BooleanResult)("SetStationRulesAsDefault", stationId, rulesReference)

        Catch ex As Exception
            Dim FailMessage As String = ReportError("setting the remote Station Rules as the Default", ex, True, False)
            Return New BooleanResult(False, ex) With {.FailMessage = FailMessage}

        End Try
    End Function

    ''' <summary>
    ''' Deletes a set of Station Rules from the database.
    ''' </summary>
    ''' <param name="rulesReference">An integer value of the reference of the set of Station Rules</param>
    ''' <returns>True if deleted successfully. Otherwise fail information.</returns>
    ''' <remarks></remarks>
    Public Async Function DeleteStationRulesAsync(rulesReference As Integer) As Task(Of BooleanResult)
        ' No local check on the reference is made here, so zero or negative values are sent to the
        ' hub as given.
        If _HubProxy Is Nothing Then Return New BooleanResult With {.FailMessage = Localisation.My.Resources.GeneralResources.NotConnectedText}

        Try
            Return Await _HubProxy.Invoke(Of BooleanResult)("DeleteStationRules", rulesReference)

        Catch ex As Exception
            Dim FailMessage As String = ReportError("deleting the Station Rules over the remote connection", ex, True, False)
            Return New BooleanResult(FailMessage, ex)

        End Try
    End Function
#End Region

End Class
End Namespace
