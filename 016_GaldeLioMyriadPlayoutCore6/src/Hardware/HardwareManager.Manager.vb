Imports GaldeLio.HardCoreClient6

Namespace Hardware

    ''' <summary>
    ''' The studio hardware of a playout: its line assignments on the HardCore devices, the line
    ''' states it reads and writes through each device's server connection, and the shared helpers
    ''' the settings screens use to make and copy assignments.
    ''' </summary>
    Public Class HardwareManager
        Inherits HardwareManagerBase

#Region "Lines"

        Private Function GetDeviceConnection(address As LineAddress) As DeviceConnection
            If address Is Nothing OrElse DeviceConnections Is Nothing Then Return Nothing
            Dim dc As DeviceConnection = Nothing
            DeviceConnections.TryGetValue(address.DeviceConnectionIndex, dc)
            Return dc
        End Function

        Public Overrides Async Function GetHardwareLineStateAsync(address As LineAddress) As Task(Of HardwareLineStateEnum)
            Dim dc = GetDeviceConnection(address)
            If dc?.ServerConnection Is Nothing Then Return HardwareLineStateEnum.Invalid
            Return Await dc.ServerConnection.ReadLineStateAsync(dc.DeviceReference, address.LineIndex)
        End Function

        Public Overrides Async Function SetHardwareLineAsync(address As LineAddress, newState As HardwareLineStateEnum, pulseDuration As TimeSpan) As Task(Of Boolean)
            Dim dc = GetDeviceConnection(address)
            If dc?.ServerConnection Is Nothing Then Return False
            Dim result As HardwareReturnCodeEnum = Await dc.ServerConnection.WriteLineStateAsync(dc.DeviceReference, address.LineIndex, newState, pulseDuration)
            If result <> HardwareReturnCodeEnum.OK Then Return False
            For Each assignment In LineAssignments.Where(Function(a) IsSameAddress(a.Address, address))
                assignment.State = newState
            Next
            Return True
        End Function

        ''' <summary>
        ''' Sets every line assigned to a status display of type T that shows the display value
        ''' given.
        ''' </summary>
        Public Overrides Sub SetHardwareStatusLines(Of T)(display As Integer, newState As HardwareLineStateEnum, pulseDuration As TimeSpan, reason As String)
            If LineAssignments Is Nothing Then Return
            For Each assignment In LineAssignments.ToList()
                Dim status = TryCast(assignment.Assignment, LineAssignmentStatusBase)
                If status Is Nothing OrElse Not TypeOf status Is T OrElse status.DisplayValue <> display Then Continue For
                ___BRDebug.Append($"Hardware status {GetType(T).Name}:{display} -> {newState} ({reason})", DebugMode.Normal)
                Dim unused = SetHardwareLineAsync(assignment.Address, newState, pulseDuration)
            Next
        End Sub

        Public Overrides Sub RemoveAllConnections()
            For Each dc In DeviceConnections.Values.ToList()
                Dim connection = dc.ServerConnection
                If connection IsNot Nothing Then
                    RemoveHandler connection.HardwareEventsReceived, AddressOf Connection_HardwareEventsReceived
                    Dim unused = connection.DisconnectAsync()
                End If
            Next
            DeviceConnections.Clear()
        End Sub

        ''' <summary>
        ''' Follows a device's server connection: its line events reach the assignments on those
        ''' lines and are raised as LineEvent.
        ''' </summary>
        Public Sub AddConnection(index As Integer, dc As DeviceConnection)
            If dc Is Nothing Then Return
            DeviceConnections(index) = dc
            If dc.ServerConnection IsNot Nothing Then AddHandler dc.ServerConnection.HardwareEventsReceived, AddressOf Connection_HardwareEventsReceived
        End Sub

        Private Sub Connection_HardwareEventsReceived(sender As Object, e As HardwareEventArgs)
            If e?.Events Is Nothing Then Return
            Dim index As Integer = DeviceConnections.Where(Function(kv) kv.Value.ServerConnection Is sender).Select(Function(kv) kv.Key).DefaultIfEmpty(-1).First()
            If index < 0 Then Return
            For Each hardwareEvent In e.Events
                For Each assignment In LineAssignments.Where(Function(a) a.Address IsNot Nothing AndAlso a.Address.DeviceConnectionIndex = index AndAlso a.Address.LineIndex = hardwareEvent.DeviceLineIndex).ToList()
                    assignment.State = hardwareEvent.NewState
                    TriggerLineEvent(assignment, hardwareEvent)
                Next
            Next
        End Sub

        Private Shared Function IsSameAddress(a As LineAddress, b As LineAddress) As Boolean
            Return a IsNot Nothing AndAlso b IsNot Nothing AndAlso a.DeviceConnectionIndex = b.DeviceConnectionIndex AndAlso a.LineIndex = b.LineIndex
        End Function

#End Region

#Region "Assignments"

        ''' <summary>
        ''' A new assignment of the type given; a type with no class of its own is not assigned.
        ''' </summary>
        Public Shared Function GetHardwareActionClass(assignmentType As LineAssignmentTypeEnum) As LineAssignmentBase
            Select Case assignmentType
                Case LineAssignmentTypeEnum.CommandProcessorControl : Return New CommandProcessorControl()
                Case LineAssignmentTypeEnum.DashboardControl : Return New DashboardControl()
                Case LineAssignmentTypeEnum.FavouriteControl : Return New FavouriteControl()
                Case LineAssignmentTypeEnum.FavouriteStatus : Return New FavouriteStatus(CType(0, FavouriteStatus.DisplayEnum), 1)
                Case LineAssignmentTypeEnum.LogControl : Return New LogControl()
                Case LineAssignmentTypeEnum.LayoutControl : Return New LayoutControl()
                Case LineAssignmentTypeEnum.QaeControl : Return New QaeControl()
                Case LineAssignmentTypeEnum.QaeStatus : Return New QaeStatus(QaeStatus.DisplayEnum.IsRunning, -1)
                Case LineAssignmentTypeEnum.MediaEditorControl : Return New MediaEditorControl()
                Case LineAssignmentTypeEnum.MediaEditorStatus : Return New MediaEditorStatus()
                Case LineAssignmentTypeEnum.MediaItemControl : Return New MediaItemControl()
                Case LineAssignmentTypeEnum.MediaViewControl : Return New MediaViewControl()
                Case LineAssignmentTypeEnum.MediaWallNavigationControl : Return New MediaWallNavigationControl()
                Case LineAssignmentTypeEnum.MediaPreviewControl : Return New MediaPreviewControl()
                Case LineAssignmentTypeEnum.MixerInterfaceStatus : Return New MixerInterfaceStatus(CType(0, MixerInterfaceStatus.DisplayEnum), 1)
                Case LineAssignmentTypeEnum.MyriadNetworkControl : Return New MyriadNetworkControl()
                Case LineAssignmentTypeEnum.MyriadNetworkStatus : Return New MyriadNetworkStatus()
                Case LineAssignmentTypeEnum.OACControl : Return New OACControl()
                Case LineAssignmentTypeEnum.OACStatus : Return New OACStatus()
                Case LineAssignmentTypeEnum.OCPStatus : Return New OCPStatus()
                Case LineAssignmentTypeEnum.PlayerControl : Return New PlayerControl()
                Case LineAssignmentTypeEnum.PlayerStatus : Return New PlayerStatus(CType(0, PlayerStatus.DisplayEnum), 1)
                Case LineAssignmentTypeEnum.RecorderControl : Return New RecorderControl()
                Case LineAssignmentTypeEnum.SegEditorControl : Return New SegEditorControl()
                Case LineAssignmentTypeEnum.OtherControl : Return New OtherControl()
                Case Else : Return New NotAssigned()
            End Select
        End Function

        ''' <summary>
        ''' The kind of line an assignment needs: status displays drive outputs, the others are
        ''' driven by inputs; an unassigned line may be either.
        ''' </summary>
        Public Shared Function GetAssignmentTypeRequiresLineType(assignmentType As LineAssignmentTypeEnum) As HardwareLineTypeEnum
            If assignmentType = LineAssignmentTypeEnum.NotAssigned Then Return HardwareLineTypeEnum.InputOutput
            If TypeOf GetHardwareActionClass(assignmentType) Is LineAssignmentStatusBase Then Return HardwareLineTypeEnum.Output
            Return HardwareLineTypeEnum.Input
        End Function

        ''' <summary>
        ''' A copy of the line assignment: its address, and its assignment through its XML.
        ''' </summary>
        Public Shared Function GetCopyOfLineAssignment(lineAssignment As LineAssignment) As LineAssignment
            If lineAssignment Is Nothing Then Return Nothing
            Dim copy As New LineAssignment
            If lineAssignment.Address IsNot Nothing Then
                copy.Address = New LineAddress With {.DeviceConnectionIndex = lineAssignment.Address.DeviceConnectionIndex, .LineIndex = lineAssignment.Address.LineIndex}
            End If
            If lineAssignment.Assignment IsNot Nothing Then
                Dim assignmentCopy = GetHardwareActionClass(lineAssignment.Assignment.AssignmentType)
                assignmentCopy.Xml = lineAssignment.Assignment.Xml
                copy.Assignment = assignmentCopy
            End If
            copy.Description = lineAssignment.Description
            Return copy
        End Function

#End Region

    End Class

End Namespace
