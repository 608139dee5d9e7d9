''' <summary>
''' Plain data holders and event argument types carry hardware device, line and server details
''' between the client and the code that raises its events. A HardwareDeviceInformation owns a list
''' of HardwareLineInformation entries, and HardwareConfigEventArgs passes a list of those devices
''' to handlers. Each HardwareEvent records one line's state change, with its device and line
''' indexes, timestamp and ServerInfo, and HardwareEventArgs batches such events under a client key.
''' ServerInfo holds connection details with a default port of 9180 and 20-second open and close
''' timeouts.
''' </summary>
Public Class HardwareDeviceInformation

    Public Property Handle As Integer
    Public Property Reference As Integer
    Public Property Description As String
    Public Property Type As Integer
    Public Property Lines As List(Of HardwareLineInformation) = New List(Of HardwareLineInformation)

End Class

Public Class HardwareLineInformation

    Public Property Index As Integer
    Public Property Description As String
    Public Property Type As HardwareLineTypeEnum
    Public Property Colour As Integer

End Class
Public NotInheritable Class HardwareConfigEventArgs

    Inherits EventArgs

    ''' <summary>
    ''' Stores the caller's list itself, so later changes to that list are seen through this field.
    ''' </summary>
    Protected Friend Devices As List(Of HardwareDeviceInformation)

    Public Sub New(ByRef devices As List(Of HardwareDeviceInformation))
        Me.Devices = devices
    End Sub

End Class

<Diagnostics.DebuggerDisplay("Device:{ServiceDeviceIndex} Line:{DeviceLineIndex} ON={IsOn}")>
Public NotInheritable Class HardwareEvent

    ''' <summary>
    ''' Both indexes start at -1 so an event built with the parameterless constructor shows it has
    ''' no device or line yet.
    ''' </summary>
    Public Property ServiceDeviceIndex As Integer = -1
    Public Property DeviceLineIndex As Integer = -1
    Public Property NewState As HardwareLineStateEnum
    Public Property PreviousState As HardwareLineStateEnum
    Public Property IsOn As Boolean
    Public Property WasOn As Boolean
    Public Property Timestamp As Date
    Public Property Server As ServerInfo
    ''' <summary>
    ''' The constructors never set this, so it stays Unused unless Friend code assigns it after
    ''' construction.
    ''' </summary>
    Friend Property LineType As HardwareLineTypeEnum = HardwareLineTypeEnum.Unused

    Public Sub New()
    End Sub

    ''' <summary>
    ''' The ByRef parameters are only read, never written back. IsOn and WasOn are taken as given
    ''' and are not derived from the two state values.
    ''' </summary>
    Public Sub New(ByRef ServiceDeviceNumber As Integer, ByRef iLineNumber As Integer, ByVal iNewState As HardwareLineStateEnum, ByRef iPreviousState As HardwareLineStateEnum,
                   ByRef bIsOn As Boolean, ByRef bWasOn As Boolean, ByRef dtEventTime As Date, ByRef serverInfo As ServerInfo)
        Me.ServiceDeviceIndex = ServiceDeviceNumber
        Me.DeviceLineIndex = iLineNumber
        Me.NewState = iNewState
        Me.PreviousState = iPreviousState
        Me.Timestamp = dtEventTime
        Me.Server = serverInfo
        Me.IsOn = bIsOn
        Me.WasOn = bWasOn
    End Sub

End Class

Public NotInheritable Class HardwareEventArgs

    Inherits EventArgs

    ''' <summary>
    ''' Starts as an empty string here, while the key in HardwareServerEventArgs starts as Nothing.
    ''' </summary>
    Private _clientKey As String = ""

    Public Property ClientKey As String
        Get
            Return _clientKey
        End Get
        Set(value As String)
            _clientKey = value
        End Set
    End Property

    Private _events As List(Of HardwareEvent)

    Public Property Events As List(Of HardwareEvent)
        Get
            Return _events
        End Get
        Set(value As List(Of HardwareEvent))
            _events = value
        End Set
    End Property

    Public Sub New(ByRef sClientKey As String, ByRef NewEvents As List(Of HardwareEvent))
        ' A missing list becomes an empty one, so handlers can loop over Events without a null
        ' check. A list that is passed in is kept by reference.
        If NewEvents IsNot Nothing Then
            Me.Events = NewEvents
        Else
            Me.Events = New List(Of HardwareEvent)
        End If
        Me.ClientKey = sClientKey
    End Sub

End Class

Public NotInheritable Class HardwareServerEventArgs

    Inherits EventArgs

    Private _clientKey As String

    Public Property ClientKey As String
        Get
            Return _clientKey
        End Get
        Set(value As String)
            _clientKey = value
        End Set
    End Property

    Public Server As ServerInfo

    Public Sub New(ByRef sClientKey As String, ByRef objServer As ServerInfo)
        Me.Server = objServer
        Me.ClientKey = sClientKey
    End Sub

End Class

Public NotInheritable Class ServerInfo

    Public Property Reference As Integer = 0
    Public Property Address As String = ""
    Public Property Port As Integer = 9180
    Public Property Description As String = ""
    Public ReadOnly Property LongDescription As String
        Get
            Return Description & " (" & Address & ")"
        End Get
    End Property
    Public Property OpenTimeout As TimeSpan = TimeSpan.FromSeconds(20)
    Public Property CloseTimeout As TimeSpan = TimeSpan.FromSeconds(20)

    Public Sub New()
    End Sub

    ''' <summary>
    ''' iPort defaults to the same 9180 as the Port property, so leaving it out keeps the usual
    ''' port.
    ''' </summary>
    Public Sub New(ByRef ID As Integer, ByRef sAddress As String, ByRef desc As String, Optional ByRef iPort As Integer = 9180)
        Me.New()
        Me.Reference = ID
        Me.Address = sAddress
        Me.Description = desc
        Me.Port = iPort
    End Sub

End Class

Public Class ClientRegistrationResult
    Public Property ClientHandle As Integer
    Public Property Result As HardwareReturnCodeEnum
End Class
