Imports System.ComponentModel
Imports GaldeLio.Common6

''' <summary>
''' Which location controls a station on air. The controller is kept in the station's row of the
''' database (MyriadDatabase.ReadOnAirController and WriteOnAirController), so every location
''' playing the station sees the same one.
''' </summary>
Public Class OnAirControl
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Public Event IsControllerChangedEvent(sender As OnAirControl)

    Public Enum ControlModeEnum
        None = 0
        Auto = 1
        Controller = 2
        Networked = 3
        All = 4
    End Enum

    ''' <summary>
    ''' How firmly the controller holds control: All refuses every request from another location.
    ''' </summary>
    Public Enum LockLevelEnum
        None = 0
        ReleaseImmediately = 1
        All = 2
    End Enum

    Public Enum RequestReasonEnum
        Explicit = 0
        StartAutomation = 1
    End Enum

    Public Enum ReleaseReasonEnum
        Explicit = 0
        ConnectionReleased = 1
    End Enum

    Public Enum StatusEnum
        NotController = 0
        Controller = 1
    End Enum

    ''' <summary>
    ''' The controller of a station as its row in the database holds it.
    ''' </summary>
    Public Class OnAirControllerInformation
        Public Property OnAirControllerLocationId As Integer
        Public Property OnAirControllerQaeMode As DbCoreShared.QaeModeEnum
        Public Property OnAirControllerLockLevel As LockLevelEnum
        Public Property OnAirControllerLastUpdatedUtc As DateTime
        Public Property LocationName As String
        Public Property LocationNetworkName As String
        Public Property LocationSoftwareType As LocationInfo.SoftwareTypeEnum
    End Class

    Private ReadOnly _Database As MyriadDatabase
    Private ReadOnly _StationId As Integer

    Public Sub New(database As MyriadDatabase, stationId As Integer)
        _Database = database
        _StationId = stationId
    End Sub

    ''' <summary>
    ''' The location this instance takes control for.
    ''' </summary>
    Public Property LocationId As Integer
    Public Property ControlMode As ControlModeEnum = ControlModeEnum.None
    Public Property LockLevel As LockLevelEnum = LockLevelEnum.None
    Public Property IsSendingInformationUpdatesEnabled As Boolean = True

    Private _IsController As Boolean
    Public Property IsController As Boolean
        Get
            Return _IsController
        End Get
        Private Set(value As Boolean)
            If _IsController = value Then Return
            _IsController = value
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(NameOf(IsController)))
            RaiseEvent IsControllerChangedEvent(Me)
        End Set
    End Property

    ''' <summary>
    ''' Takes control unless another location holds it locked (LockLevelEnum.All). True when this
    ''' location is the controller afterwards.
    ''' </summary>
    Public Function RequestOnAirControl(reason As RequestReasonEnum, silentMode As Boolean) As Boolean
        Dim info = _Database.ReadOnAirController(_StationId, silentMode)
        If info Is Nothing Then Return False
        If info.OnAirControllerLocationId <> Me.LocationId AndAlso info.OnAirControllerLocationId > 0 AndAlso info.OnAirControllerLockLevel = LockLevelEnum.All Then
            IsController = False
            Return False
        End If
        IsController = _Database.WriteOnAirController(_StationId, Me.LocationId, DbCoreShared.QaeModeEnum.AutoFade, Me.LockLevel, silentMode)
        Return IsController
    End Function

    ''' <summary>
    ''' Gives control up when this location holds it; the station is then left with no controller.
    ''' </summary>
    Public Sub ReleaseOnAirControl(reason As ReleaseReasonEnum, silentMode As Boolean)
        If Not IsController Then Return
        _Database.WriteOnAirController(_StationId, 0, DbCoreShared.QaeModeEnum.Standby, LockLevelEnum.None, silentMode)
        IsController = False
    End Sub
End Class
