' Provides an abstract base for hardware managers that keeps device connections keyed by device
' index, the line assignments that map hardware lines to program functions, and a list of other
' per-line devices. Derived classes implement line reading, line setting, status-line output and
' connection removal, and report line activity through TriggerLineEvent and
' TriggerOtherDeviceLineEvent. A LineAddress names one line as a device index plus a 1-based line
' index, which GetLineInformation resolves against the matching DeviceConnection's configuration.
' DeviceConnection wraps a server connection and turns its connect, disconnect and termination
' events into change notifications for ConnectionState.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.ComponentModel.DataAnnotations
Imports GaldeLio.Common6.UI
Imports GaldeLio.HardCoreClient6
Imports GaldeLio.MyriadPlayoutCore6.LogEntries.MyriadLogEntry
Imports GaldeLio.MyriadPlayoutCore6.OtherSettings
Imports GaldeLio.MyriadPlayoutCore6.QAEControl

Namespace Hardware
''' <summary>
''' Base Class for Hardware Managers
''' </summary>
Public MustInherit Class HardwareManagerBase

#Region "Fields"
    ''' <summary>
    ''' Keys are device indexes, the same numbers that LineAddress.DeviceConnectionIndex holds and
    ''' that GetLineInformation looks up.
    ''' </summary>
    Protected _DeviceConnections As New ObservableDictionary(Of Integer, DeviceConnection)
    ''' <summary>
    ''' Has no initializer; the constructor assigns it, so LineAssignments is not Nothing after
    ''' construction.
    ''' </summary>
    Protected _LineAssignments As ObservableCollection(Of LineAssignment)
    ''' <summary>
    ''' Exposed as-is by OtherDevices, so callers add and remove devices on this same list rather
    ''' than on a copy.
    ''' </summary>
    Protected _OtherDevices As New List(Of OtherDeviceBase)
#End Region

#Region "Properties"
#Region "General Properties"
    ''' <summary>
    ''' List of Device Connections, with the Key being the Device Index
    ''' </summary>
    Public Property DeviceConnections As ObservableDictionary(Of Integer, DeviceConnection)
        Get
            Return _DeviceConnections
        End Get
        Private Set(ByVal value As ObservableDictionary(Of Integer, DeviceConnection))
            ' Assigns only when there is no dictionary yet or the new value is not Equal to the
            ' current one; no change notification is raised either way.
            If _DeviceConnections Is Nothing OrElse Not _DeviceConnections.Equals(value) Then _DeviceConnections = value
        End Set
    End Property
    ''' <summary>
    ''' The list of Line Assignments
    ''' </summary>
    Public Property LineAssignments As ObservableCollection(Of LineAssignment)
        Get
            Return _LineAssignments
        End Get
        Private Set(ByVal value As ObservableCollection(Of LineAssignment))
            ' Same rule as the DeviceConnections setter: replace only when unset or not Equal,
            ' with no notification.
            If _LineAssignments Is Nothing OrElse Not _LineAssignments.Equals(value) Then _LineAssignments = value
        End Set
    End Property
    ''' <summary>
    ''' Returns the specified Line Information
    ''' </summary>
    ''' <param name="deviceIndex">Index of the Device Connection</param>
    ''' <param name="lineIndex">Line Index</param>
    ''' <returns>The line information, OR null (nothing) if not found</returns>
    ''' <remarks>Line Index is 1-based</remarks>
    Public Function GetLineInformation(ByVal deviceIndex As Integer, ByVal lineIndex As Integer) As HardwareLineInformation
        ' Each check returns Nothing instead of throwing, so callers must treat Nothing as "no
        ' such line".
        If _DeviceConnections Is Nothing Then Return Nothing
        ' The range check compares against Count before the indexer is used with deviceIndex as a
        ' key, so look-ups rely on keys running from 0 to Count-1.
        If deviceIndex < 0 Or deviceIndex >= _DeviceConnections.Count Then Return Nothing
        Dim dc As DeviceConnection = _DeviceConnections(deviceIndex)
        If dc.DeviceConfiguration Is Nothing Then Return Nothing
        ' lineIndex is 1-based: with 8 configured lines, 1 through 8 are accepted, while 0 and 9
        ' return Nothing.
        If lineIndex <= 0 Or lineIndex > dc.DeviceConfiguration.Lines.Count Then Return Nothing
        Return dc.DeviceConfiguration.Lines(lineIndex - 1)
    End Function
    ''' <summary>
    ''' List of other devives (like IHB, HostPBX), to be used (if any) on a per-line basis.
    ''' </summary>
    Public ReadOnly Property OtherDevices As List(Of OtherDeviceBase)
        Get
            Return _OtherDevices
        End Get
    End Property
#End Region

#Region "Events"
    ''' <summary>
    ''' Handlers receive the raising manager, the affected assignment and the hardware event.
    ''' RaiseEvent can only run in the declaring class, so derived managers raise it through
    ''' TriggerLineEvent.
    ''' </summary>
    Public Event LineEvent As Action(Of HardwareManagerBase, LineAssignment, HardwareEvent)
    Protected Sub TriggerLineEvent(assignment As LineAssignment, e As HardwareEvent)
        RaiseEvent LineEvent(Me, assignment, e)
    End Sub

    ''' <summary>
    ''' Raised by derived managers through TriggerOtherDeviceLineEvent; the arguments carry the
    ''' device, assignment, on/off state and source reference.
    ''' </summary>
    Public Event OtherDeviceLineEvent(sender As HardwareManagerBase, e As OtherDeviceLineEventArgs)
    Protected Sub TriggerOtherDeviceLineEvent(e As OtherDeviceLineEventArgs)
        RaiseEvent OtherDeviceLineEvent(Me, e)
    End Sub
#End Region
#End Region

    ''' <summary>
    ''' Creates an empty instance
    ''' </summary>
    Public Sub New()
        ' Goes through the private setters. After this runs, both collections exist, so the
        ' properties can be read without a null check.
        DeviceConnections = New ObservableDictionary(Of Integer, DeviceConnection)
        LineAssignments = New ObservableCollection(Of LineAssignment)
    End Sub

    Public MustOverride Function GetHardwareLineStateAsync(ByVal address As LineAddress) As Task(Of HardwareLineStateEnum)
    Public MustOverride Function SetHardwareLineAsync(ByVal address As LineAddress, newState As HardwareLineStateEnum, ByVal pulseDuration As TimeSpan) As Task(Of Boolean)
    ''' <summary>
    ''' The display number, new state, pulse duration and reason are all passed to the derived
    ''' implementation, which decides which lines change.
    ''' </summary>
    Public MustOverride Sub SetHardwareStatusLines(Of T)(ByVal display As Integer, ByVal newState As HardwareLineStateEnum, pulseDuration As TimeSpan, reason As String)

    ''' <summary>
    ''' Remove all connections
    ''' </summary>
    Public MustOverride Sub RemoveAllConnections()

    ''' <summary>
    ''' Device Connection
    ''' </summary>
    Public Class DeviceConnection
        Implements INotifyPropertyChanged

        ''' <summary>
        ''' Property Changed Event
        ''' </summary>
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
        ''' <summary>
        ''' Notifies the Property has changed
        ''' </summary>
        Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
            ' ServerConnection and the connection event handlers below use this to tell bound
            ' views to re-read a property.
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub

#Region "Parameters"
        ''' <summary>
        ''' Address (IP or DNS) of the HardCore Server
        ''' </summary>
        Public Property ServerAddress As String
        ''' <summary>
        ''' Port of the HardCore Server
        ''' </summary>
        Public Property ServerPort As Integer
        ''' <summary>
        ''' Reference for this connection. This number must be unique.
        ''' </summary>
        Public Property DeviceReference As Integer
        ''' <summary>
        ''' Description for this connection. Used mostly for Status windows.
        ''' </summary>
        Public Property Description As String
#End Region

#Region "Properties"
        ''' <summary>
        ''' WithEvents lets the Handles clauses below follow whichever Connection is assigned.
        ''' Replacing it detaches those handlers from the old instance and attaches them to the new
        ''' one.
        ''' </summary>
        Private WithEvents _ServerConnection As Connection
        ''' <summary>
        ''' The HardCore Client Connection
        ''' </summary>
        Public Property ServerConnection As Connection
            Get

                Return _ServerConnection
            End Get
            Set(value As Connection)
                ' Notifies only on an actual change. Assigning the same Equal connection raises no
                ' event and keeps the current handlers.
                If _ServerConnection Is Nothing OrElse Not _ServerConnection.Equals(value) Then

                    _ServerConnection = value
                    NotifyPropertyChanged(NameOf(ServerConnection))
                End If
            End Set
        End Property

        Private Sub _ServerConnection_Connected(sender As Object, e As EventArgs) Handles _ServerConnection.Connected
            ' ConnectionState is computed rather than stored, so every connection event below
            ' signals a change to it. Without this, bound status displays would keep showing the
            ' old state.
            NotifyPropertyChanged(NameOf(ConnectionState))
        End Sub

        Private Sub _ServerConnection_DeviceUnavailable(sender As Object, e As HardwareServerEventArgs) Handles _ServerConnection.DeviceUnavailable
            NotifyPropertyChanged(NameOf(ConnectionState))
        End Sub

        Private Sub _ServerConnection_Disconnected(sender As Object, e As EventArgs) Handles _ServerConnection.Disconnected
            NotifyPropertyChanged(NameOf(ConnectionState))
        End Sub

        Private Sub _ServerConnection_OnServiceTerminating(sender As Object, e As HardwareServerEventArgs) Handles _ServerConnection.OnServiceTerminating
            NotifyPropertyChanged(NameOf(ConnectionState))
        End Sub

        ''' <summary>
        ''' The Connection State
        ''' </summary>
        Public ReadOnly Property ConnectionState As HardwareCommunicationState
            Get
                ' With no connection yet (for example on a copy made by GetCopy), the state reads
                ' Unavailable rather than throwing.
                If ServerConnection Is Nothing Then Return HardwareCommunicationState.Unavailable

                Return ServerConnection.ConnectionState
            End Get
        End Property

        ''' <summary>
        ''' The Device Configuration
        ''' </summary>
        Public Property DeviceConfiguration As HardwareDeviceInformation
#End Region
        Public Overrides Function ToString() As String
            ' The third format value is the not-connected text when there is no connection,
            ' otherwise the live connection state.
            Return String.Format(My.Resources.PlayoutStringResources.Value1Colon2WithBracketsText, ServerAddress, Description, If(ServerConnection Is Nothing, Localisation.My.Resources.GeneralResources.NotConnectedText, ServerConnection.ConnectionState))
        End Function

        ''' <summary>
        ''' Creates a copy of this Device Connection (but not the ServerConnection itself, just its Configuration if any)
        ''' </summary>
        Public Function GetCopy() As DeviceConnection
            ' The copy has no ServerConnection, so its ConnectionState reports Unavailable until a
            ' connection is assigned.
            Return New DeviceConnection With {.ServerAddress = Me.ServerAddress, .ServerPort = Me.ServerPort, .DeviceReference = Me.DeviceReference, .Description = Me.Description, .DeviceConfiguration = Me.DeviceConfiguration}
        End Function

    End Class


    ''' <summary>
    ''' Line Address
    ''' </summary>
    Public Class LineAddress
        Implements INotifyPropertyChanged

        ''' <summary>
        ''' Property Changed Event
        ''' </summary>
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
        ''' <summary>
        ''' Notifies the Property has changed
        ''' </summary>
        Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub

#Region "Parameters"
        ''' <summary>
        ''' Defaults to 0, so a new LineAddress points at the first device until set.
        ''' </summary>
        Private _DeviceConnectionIndex As Integer
        ''' <summary>
        ''' Index of the Device Connection (Server Connection) for the Line
        ''' </summary>
        <Display(Name:="Device Index", Description:="The Device index from the Hardware Settings window. The first device is 0, the second is 1 and so on.")>
        Public Property DeviceConnectionIndex As Integer
            Get
                Return _DeviceConnectionIndex
            End Get
            Set(value As Integer)

                ' AddressString and LineReference are both derived from this value, so each real
                ' change notifies all three properties.
                If Not _DeviceConnectionIndex.Equals(value) Then
                    _DeviceConnectionIndex = value
                    NotifyPropertyChanged(NameOf(DeviceConnectionIndex))
                    NotifyPropertyChanged(NameOf(AddressString))
                    NotifyPropertyChanged(NameOf(LineReference))
                End If
            End Set
        End Property

        ''' <summary>
        ''' 1-based; 0 means no line, which HasValidLineSettings rejects.
        ''' </summary>
        Private _LineIndex As Integer = 0
        ''' <summary>
        ''' The Line Index
        ''' </summary>
        ''' <remarks>The Index of the line in the Item Configuration. NOT the line index as used by the user. Line Index is 1-based.</remarks>
        <Display(Name:="Line Number", Description:="The Line number from the Hardware Settings window. The first line is 1, the second is 2 and so on.")>
        Public Property LineIndex As Integer
            Get
                Return _LineIndex
            End Get
            Set(value As Integer)

                ' Notifies the same three properties as DeviceConnectionIndex, for the same
                ' reason.
                If Not _LineIndex.Equals(value) Then
                    _LineIndex = value
                    NotifyPropertyChanged(NameOf(LineIndex))
                    NotifyPropertyChanged(NameOf(AddressString))
                    NotifyPropertyChanged(NameOf(LineReference))
                End If
            End Set
        End Property
#End Region

        ''' <summary>
        ''' Creates an empty instance
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Creates an empty instance, with the specified parameters
        ''' </summary>
        Public Sub New(deviceConnectionIndex As Integer, lineIndex As Integer)
            ' Assigns through the properties, so the change notifications and the equality checks
            ' apply. Passing (0, 0) changes nothing and raises no events.
            Me.DeviceConnectionIndex = deviceConnectionIndex
            Me.LineIndex = lineIndex
        End Sub
        ''' <summary>
        ''' Checks whether the Parmeters are in an empty state
        ''' </summary>
        Public Function IsEmpty() As Boolean
            If DeviceConnectionIndex < 0 And LineIndex = 0 Then
                Return True
            End If

            Return False
        End Function

        ''' <summary>
        ''' Checks whether the Line Parmeters are set correctly
        ''' </summary>
        Public Function HasValidLineSettings() As Boolean
            ' Valid means device index 0 or more and line index 1 or more; for example {0:1}
            ' passes and {0:0} fails.
            If DeviceConnectionIndex < 0 Then Return False
            If LineIndex <= 0 Then Return False

            Return True
        End Function

        ''' <summary>
        ''' Gets and/or sets the address as a String (for Display purposes only)
        ''' </summary>
        <Browsable(False)>
        Public Property AddressString As String
            Get
                ' Reads the same "{device:line}" text that ToString produces.
                Return ToString()
            End Get
            Set(value As String)

                If String.IsNullOrWhiteSpace(value) = False AndAlso Not value.Equals(ToString()) Then
                    Dim sA() As String = Split(value.Replace("{", "").Replace("}", ""), ":")
                    ' Text without exactly one colon, such as "2" or "1:2:3", leaves the address
                    ' unchanged. Val turns a non-numeric part into 0.
                    If sA.Length = 2 Then
                        DeviceConnectionIndex = Val(sA(0))
                        LineIndex = Val(sA(1))
                    End If
                End If
            End Set
        End Property

        Public Overrides Function ToString() As String
            Return String.Format("{{{0}:{1}}}", DeviceConnectionIndex, LineIndex)
        End Function

        <Browsable(False)>
        Public ReadOnly Property LineReference As Integer
            Get
                ' Packs both parts into one number, for example {2:5} gives 205. It stays unique
                ' only while LineIndex is 0 to 99: {0:105} and {1:5} both give 105.
                Return DeviceConnectionIndex * 100 + LineIndex
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The numeric values and the EnumOrder values are independent. Description supplies the
    ''' display text and EnumOrder the sort position, while the number is the value itself. For
    ''' example, FavouriteControl is 1 but sorts at 20.
    ''' </summary>
    Public Enum LineAssignmentTypeEnum
        <System.ComponentModel.Description("Not assigned")>
        <EnumFunctions.EnumOrder(Order:=-1)>
        NotAssigned = 0
        <System.ComponentModel.Description("Command Processor control")>
        <EnumFunctions.EnumOrder(Order:=10)>
        CommandProcessorControl = 112
        <System.ComponentModel.Description("Dashboard control")>
        <EnumFunctions.EnumOrder(Order:=15)>
        DashboardControl = 257
        <System.ComponentModel.Description("Favourite control")>
        <EnumFunctions.EnumOrder(Order:=20)>
        FavouriteControl = 1
        ''' <summary>
        ''' Shares order 20 with FavouriteControl, so their relative order comes from whatever sort
        ''' EnumOrder feeds.
        ''' </summary>
        <System.ComponentModel.Description("Favourite status display")>
        <EnumFunctions.EnumOrder(Order:=20)>
        FavouriteStatus = 2
        <System.ComponentModel.Description("Log control")>
        <EnumFunctions.EnumOrder(Order:=30)>
        LogControl = 5
        <System.ComponentModel.Description("Layout control")>
        <EnumFunctions.EnumOrder(Order:=40)>
        LayoutControl = 6
        <System.ComponentModel.Description("Log playback control")>
        <EnumFunctions.EnumOrder(Order:=51)>
        QaeControl = 97
        <System.ComponentModel.Description("Log playback status display")>
        <EnumFunctions.EnumOrder(Order:=52)>
        QaeStatus = 98
        <System.ComponentModel.Description("MediaEditor control")>
        <EnumFunctions.EnumOrder(Order:=55)>
        MediaEditorControl = 68
        <System.ComponentModel.Description("MediaEditor status display")>
        <EnumFunctions.EnumOrder(Order:=56)>
        MediaEditorStatus = 69
        <System.ComponentModel.Description("MediaItem control")>
        <EnumFunctions.EnumOrder(Order:=60)>
        MediaItemControl = 64
        <System.ComponentModel.Description("MediaView control")>
        <EnumFunctions.EnumOrder(Order:=62)>
        MediaViewControl = 66
        <System.ComponentModel.Description("MediaWall navigation")>
        <EnumFunctions.EnumOrder(Order:=64)>
        MediaWallNavigationControl = 9
        <System.ComponentModel.Description("Media Preview control")>
        <EnumFunctions.EnumOrder(Order:=65)>
        MediaPreviewControl = 17
        <System.ComponentModel.Description("Mixer Interface status display")>
        <EnumFunctions.EnumOrder(Order:=70)>
        MixerInterfaceStatus = 103
        <System.ComponentModel.Description("Myriad Network control")>
        <EnumFunctions.EnumOrder(Order:=80)>
        MyriadNetworkControl = 87
        <System.ComponentModel.Description("Myriad Network status display")>
        <EnumFunctions.EnumOrder(Order:=81)>
        MyriadNetworkStatus = 86
        <System.ComponentModel.Description("Notification display")>
        <EnumFunctions.EnumOrder(Order:=90)>
        NotificationStatus = 512
        <System.ComponentModel.Description("OnAir control")>
        <EnumFunctions.EnumOrder(Order:=100)>
        OACControl = 80
        <System.ComponentModel.Description("OnAir status display")>
        <EnumFunctions.EnumOrder(Order:=101)>
        OACStatus = 81
        <System.ComponentModel.Description("OCP status display")>
        <EnumFunctions.EnumOrder(Order:=105)>
        OCPStatus = 85
        <System.ComponentModel.Description("Player control")>
        <EnumFunctions.EnumOrder(Order:=130)>
        PlayerControl = 3
        <System.ComponentModel.Description("Player status display")>
        <EnumFunctions.EnumOrder(Order:=140)>
        PlayerStatus = 4
        <System.ComponentModel.Description("Recorder control")>
        <EnumFunctions.EnumOrder(Order:=150)>
        RecorderControl = 7
        <System.ComponentModel.Description("Recorder status display")>
        <EnumFunctions.EnumOrder(Order:=160)>
        RecorderStatus = 8
        <System.ComponentModel.Description("SegEdit control")>
        <EnumFunctions.EnumOrder(Order:=170)>
        SegEditorControl = 101
        <System.ComponentModel.Description("SegEdit status display")>
        <EnumFunctions.EnumOrder(Order:=180)>
        SegEditorStatus = 102
        ''' <summary>
        ''' Evaluates to 144, distinct from CommandProcessorControl's 112.
        ''' </summary>
        <System.ComponentModel.Description("Other control")>
        <EnumFunctions.EnumOrder(Order:=400)>
        OtherControl = 112 + 32
    End Enum
    ''' <summary>
    ''' Binds one LineAddress to a LineAssignmentBase and tracks the line's current state, which
    ''' State reports through change notifications.
    ''' </summary>
    Public Class LineAssignment
        Implements INotifyPropertyChanged

        ''' <summary>
        ''' Property Changed Event
        ''' </summary>
        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
        ''' <summary>
        ''' Notifies the Property has changed
        ''' </summary>
        Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub

#Region "Parameters"
        Private _Address As LineAddress
        ''' <summary>
        ''' The Line Address
        ''' </summary>
        Public Property Address As LineAddress
            Get
                Return _Address
            End Get
            Set(value As LineAddress)

                ' Address and Assignment setters raise no PropertyChanged, unlike State.
                _Address = value
            End Set
        End Property

        Private _Assignment As LineAssignmentBase
        ''' <summary>
        ''' The Base Assignment
        ''' </summary>
        Public Property Assignment As LineAssignmentBase
            Get
                Return _Assignment
            End Get
            Set(value As LineAssignmentBase)

                _Assignment = value
            End Set
        End Property
#End Region

        ''' <summary>
        ''' Neither constructor sets this field, so it is Nothing until assigned elsewhere.
        ''' </summary>
        Public Subscription As ClientLineSubscription

        ''' <summary>
        ''' Creates an empty Line Assignment
        ''' </summary>
        Public Sub New()
            Address = New LineAddress(0, 0)
        End Sub

        ''' <summary>
        ''' Creates a Line Assignment for the specified Assignment Type
        ''' </summary>
        Public Sub New(assignment As LineAssignmentBase)
            Address = New LineAddress(0, 0)
            Me.Assignment = assignment
        End Sub

        ''' <summary>
        ''' An empty value makes the Description getter fall back to generated text.
        ''' </summary>
        Private _Description As String = ""

        Private _State As HardwareLineStateEnum
        Public Property State As HardwareLineStateEnum
            Get

                Return _State
            End Get
            Set(value As HardwareLineStateEnum)
                ' Notifies only on an actual change, so repeated reports of the same state raise
                ' no events.
                If Not _State.Equals(value) Then

                    _State = value
                    NotifyPropertyChanged(NameOf(State))
                End If
            End Set
        End Property

        Public Overrides Function ToString() As String
            ' Uses the Description property, so a generated description appears when none was set.
            Return String.Format(Localisation.My.Resources.GeneralResources.ValueCurrentState1AddressColon2Text, Description, State.ToString(), Address.ToString())
        End Function

        Public Property Description As String
            Get

                ' VB treats Nothing as equal to "" in this comparison, so both an unset and a
                ' Nothing description fall back. The fallback is the unknown text without an
                ' Assignment, otherwise the formatted Assignment.ToString().
                If _Description = "" Then Return If(Assignment Is Nothing, Localisation.My.Resources.GeneralResources.UnknownParenthesesText, String.Format(My.Resources.PlayoutStringResources.InterpolatedValueText, Assignment.ToString()))

                Return _Description
            End Get
            Set(value As String)
                ' Stores the value when the current one is Nothing or differs, with no change
                ' notification.
                If _Description Is Nothing OrElse Not _Description.Equals(value) Then _Description = value
            End Set
        End Property
        ''' <summary>
        ''' Checks whetehr this is  vlaid assignment
        ''' </summary>
        Public ReadOnly Property IsValid As Boolean
            Get
                ' Checks run cheapest first: the address, then the description, then the
                ' assignment, whose own IsValid decides the result.
                If Not Address.HasValidLineSettings() Then Return False


                ' Because an empty description falls back to generated text, this rejects mainly a
                ' description set to whitespace, such as "  ", which is not "" and so is returned
                ' as-is.
                If String.IsNullOrWhiteSpace(Description) Then Return False


                If Assignment Is Nothing Then Return False

                Return Assignment.IsValid
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Raised through TriggerOtherDeviceLineEvent. IsOn gives the line's on or off state, and
    ''' SourceReference is passed through unchanged for the handler.
    ''' </summary>
    Public Class OtherDeviceLineEventArgs
        Inherits EventArgs

        Public OtherDevice As OtherDeviceBase
        Public Assignment As LineAssignmentBase
        Public IsOn As Boolean
        Public SourceReference As String
    End Class


End Class
End Namespace
