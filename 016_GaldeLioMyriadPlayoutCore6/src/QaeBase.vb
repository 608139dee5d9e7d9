Imports System.ComponentModel
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6

''' <summary>
''' What every audio engine (QAE) holds: its station, database and log, its state and on-air
''' control, the items it is playing or about to play and the items completing. Setting the log
''' joins the engine to the log's item, hour and start time events.
''' </summary>
Partial Public MustInherit Class QaeBase
    Implements INotifyPropertyChanged

#Region "Types"

    Public Enum DumpTypeEnum
        Dump
        DumpAndDelete
    End Enum

    ''' <summary>
    ''' A position of an item sent to the on-air playout program's listeners.
    ''' </summary>
    Public Class QaeItemPositionUpdate
        Public Property PlayedTime As TimeSpan
        Public Property RemainingTime As TimeSpan
        Public Property SecondaryRemainingTime As TimeSpan
    End Class

    Public Class QaeItemEventArgs
        Inherits CancelEventArgs

        Public Sub New(item As QaeBaseItem)
            Me.Item = item
        End Sub

        Public ReadOnly Property Item As QaeBaseItem
    End Class

#End Region

#Region "INotifyPropertyChanged"

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Sub NotifyPropertyChanged(propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

#End Region

    Protected ReadOnly Property MetricsWatcher As New Metrics.ObjectWatcher(Me)

    Protected Sub New()
        _ActiveItems = New QaeItems
        _QaeState = New QaeState
        ProcessName = "QAE"
    End Sub

#Region "Properties"

    ''' <summary>
    ''' The name the engine's debug lines carry.
    ''' </summary>
    Public Property ProcessName As String

    Protected _StationId As Integer
    Public Property StationId As Integer
        Get
            Return _StationId
        End Get
        Set(value As Integer)
            If _StationId <> value Then
                _StationId = value
                ProcessName = $"QAE{value}"
                NotifyPropertyChanged(NameOf(StationId))
            End If
        End Set
    End Property

    Protected _MyriadDatabase As MyriadDatabaseBase
    Public Property MyriadDatabase As MyriadDatabaseBase
        Get
            Return _MyriadDatabase
        End Get
        Set(value As MyriadDatabaseBase)
            _MyriadDatabase = value
            NotifyPropertyChanged(NameOf(MyriadDatabase))
        End Set
    End Property

    Protected _QaeState As QaeState
    Public ReadOnly Property QaeState As QaeState
        Get
            Return _QaeState
        End Get
    End Property

    Protected WithEvents _ActiveItems As QaeItems
    Public ReadOnly Property ActiveItems As QaeItems
        Get
            Return _ActiveItems
        End Get
    End Property

    ''' <summary>
    ''' Tells the engine when the log rows it plays change in the database.
    ''' </summary>
    Protected _DatabaseNotification As SqlNotification

    Protected WithEvents _OnAirControl As OnAirControl
    Public Property OnAirControl As OnAirControl
        Get
            Return _OnAirControl
        End Get
        Set(value As OnAirControl)
            _OnAirControl = value
            NotifyPropertyChanged(NameOf(OnAirControl))
        End Set
    End Property

    ''' <summary>
    ''' While segments are edited the engine plays a preview and writes no timings.
    ''' </summary>
    Public Property SegEditMode As Boolean

    ''' <summary>
    ''' The part of the log whose changes concern the engine.
    ''' </summary>
    Public Property QaeEarliestInterestedSequence As LogItemSequence
    Public Property QaeLatestInterestedSequence As LogItemSequence

    Protected _Log As ILog
    ''' <summary>
    ''' The station's log. Assigning it moves the engine's handlers to the new log.
    ''' </summary>
    Public Property Log As ILog
        Get
            Return _Log
        End Get
        Set(value As ILog)
            If _Log Is value Then Return
            If _Log IsNot Nothing Then
                RemoveHandler _Log.ItemChangedEvent, AddressOf LogItemChangedHandler
                RemoveHandler _Log.HoursChangedEvent, AddressOf LogHoursChangedHandler
                Dim oldFullLog = TryCast(_Log, MyriadLog)
                If oldFullLog IsNot Nothing Then
                    RemoveHandler oldFullLog.PreviewHourStartTimesUpdated, AddressOf PreviewHourStartTimesUpdatedHandler
                    RemoveHandler oldFullLog.HourStartTimesUpdated, AddressOf HourStartTimesUpdatedHandler
                End If
            End If
            _Log = value
            If _Log IsNot Nothing Then
                AddHandler _Log.ItemChangedEvent, AddressOf LogItemChangedHandler
                AddHandler _Log.HoursChangedEvent, AddressOf LogHoursChangedHandler
                Dim newFullLog = TryCast(_Log, MyriadLog)
                If newFullLog IsNot Nothing Then
                    AddHandler newFullLog.PreviewHourStartTimesUpdated, AddressOf PreviewHourStartTimesUpdatedHandler
                    AddHandler newFullLog.HourStartTimesUpdated, AddressOf HourStartTimesUpdatedHandler
                End If
            End If
            NotifyPropertyChanged(NameOf(Log))
            NotifyPropertyChanged(NameOf(FullLog))
        End Set
    End Property

    ''' <summary>
    ''' The log as a full database log; Nothing for a remote or preview log.
    ''' </summary>
    Public ReadOnly Property FullLog As MyriadLog
        Get
            Return TryCast(_Log, MyriadLog)
        End Get
    End Property

#End Region

#Region "Mode"

    Public MustOverride Function ChangeModeAsync(params As IQae.ChangeModeParams) As Task(Of Boolean)

    ''' <summary>
    ''' Changes the engine to the mode given, from the log item given.
    ''' </summary>
    Public Function ChangeModeAsync(startSequence As LogItemSequence, newMode As DbCoreShared.QaeModeEnum, reason As IQae.ChangeModeReasonEnum,
                                    promptStartAfterCurrent As Boolean, forceTakeOnAirControl As Boolean, silentMode As Boolean) As Task(Of Boolean)
        Return ChangeModeAsync(New IQae.ChangeModeParams With {.StartSequence = startSequence, .NewMode = newMode, .Reason = reason,
                                                                .PromptStartAfterCurrent = promptStartAfterCurrent,
                                                                .ForceTakeOnAirControl = forceTakeOnAirControl, .SilentMode = silentMode})
    End Function

#End Region

#Region "Debug"

    Protected Sub DebugAppend(message As String, Optional indent As DebugIndent = DebugIndent.DefaultIndent)
        ___BRDebug.Append($"{ProcessName}: {message}", DebugMode.QAE, indent)
    End Sub

    Protected Sub DebugMethodEnter(details As String, <Runtime.CompilerServices.CallerMemberName> Optional memberName As String = Nothing)
        ___BRDebug.EnterMethod2(DebugMode.QAE, $"{ProcessName}: {details}", memberName)
    End Sub

    Protected Sub DebugMethodExit(details As String, <Runtime.CompilerServices.CallerMemberName> Optional memberName As String = Nothing)
        ___BRDebug.ExitMethod2(DebugMode.QAE, $"{ProcessName}: {details}", memberName)
    End Sub

#End Region

#Region "What the engine does"

    Protected Overridable Sub LogItemChangedHandler(sender As ILog, e As ILog.LogItemChangedEventArgs)
    End Sub

    Protected Overridable Sub LogHoursChangedHandler(sender As ILog, e As ILog.LogHoursChangedEventArgs)
    End Sub

    Protected Overridable Sub PreviewHourStartTimesUpdatedHandler(sender As MyriadLog, e As MyriadLog.HourStartTimesUpdatedEventArgs)
    End Sub

    Protected Overridable Sub HourStartTimesUpdatedHandler(sender As MyriadLog, e As MyriadLog.HourStartTimesUpdatedEventArgs)
    End Sub

    ''' <summary>
    ''' Changes the engine to the mode given.
    ''' </summary>
    Protected MustOverride Sub ExecuteChangeModeAsync(newMode As DbCoreShared.QaeModeEnum?)

    Public MustOverride Sub FadeAllCompletingItems(duration As TimeSpan?)

    Public MustOverride Sub CloseAllCompletingItems()

#End Region

End Class
