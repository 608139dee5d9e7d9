Imports System.ComponentModel
Imports System.Globalization
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadMediaEngineCore6

Namespace AutoPlayer

    ''' <summary>
    ''' What the auto-player of one station works with: the database, the station, the player and its
    ''' engine, the weekly schedule, and the views and view models that listen (the callbacks).
    ''' Days are numbered in display order, from the culture's first day of the week.
    ''' </summary>
    Public Class AutoPlayerContext
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
        Protected Sub NotifyPropertyChanged(propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub

        Private ReadOnly _Callbacks As New List(Of IAutoPlayerEngineCallback)
        Private ReadOnly _CallbacksLock As New Object

        Public Sub New(myriadDatabase As MyriadDatabase, stationId As Integer, sharedSettings As SharedSettings, mediaPlayer As MediaPlayerBase)
            _MyriadDatabase = myriadDatabase
            Me.StationId = stationId
            _SharedSettings = sharedSettings
            Me.MediaPlayer = mediaPlayer
            Me.AutoPlayerEngine = New AutoPlayerEngine(mediaPlayer, AddressOf GetCallbacks)
            Me.ScheduleItems = New AutoPlayerScheduleItems(Me)
            Me.Settings = New AutoPlayerSettings(Me)
            modAutoPlayer6.GetDayOfWeekNames()
            Me.DayInfos = Enumerable.Range(0, 7).Select(Function(i) New AutoPlayerDayInfo With {.DayOfWeek = CType((i + CInt(CultureInfo.CurrentCulture.DateTimeFormat.FirstDayOfWeek)) Mod 7, DayOfWeek), .DayName = modAutoPlayer6.DayOfWeekName(i)}).ToList
        End Sub

        Private _MyriadDatabase As MyriadDatabase
        Public Property MyriadDatabase As MyriadDatabase
            Get
                Return _MyriadDatabase
            End Get
            Set(value As MyriadDatabase)
                If _MyriadDatabase Is Nothing OrElse Not _MyriadDatabase.Equals(value) Then
                    _MyriadDatabase = value
                    NotifyPropertyChanged("MyriadDatabase")
                End If
            End Set
        End Property

        Private _SharedSettings As SharedSettings
        Public Property SharedSettings As SharedSettings
            Get
                Return _SharedSettings
            End Get
            Set(value As SharedSettings)
                If _SharedSettings Is Nothing OrElse Not _SharedSettings.Equals(value) Then
                    _SharedSettings = value
                    NotifyPropertyChanged("SharedSettings")
                End If
            End Set
        End Property

        Public ReadOnly Property StationId As Integer
        Public ReadOnly Property MediaPlayer As MediaPlayerBase
        Public ReadOnly Property AutoPlayerEngine As AutoPlayerEngine
        Public ReadOnly Property ScheduleItems As AutoPlayerScheduleItems

        ''' <summary>
        ''' The schedule file: ReadAsync loads it, and each change to the schedule writes it back.
        ''' </summary>
        Public ReadOnly Property Settings As AutoPlayerSettings

        ''' <summary>
        ''' The seven days in display order (index 0 is the culture's first day of the week).
        ''' </summary>
        Public ReadOnly Property DayInfos As List(Of AutoPlayerDayInfo)

        ''' <summary>
        ''' The display index (0 to 6) of a day of the week.
        ''' </summary>
        Public Function GetIndexOfDay(day As DayOfWeek) As Integer
            Return (CInt(day) - CInt(CultureInfo.CurrentCulture.DateTimeFormat.FirstDayOfWeek) + 7) Mod 7
        End Function

        Public Sub RegisterCallback(callback As IAutoPlayerEngineCallback)
            If callback Is Nothing Then Exit Sub
            SyncLock _CallbacksLock
                If Not _Callbacks.Contains(callback) Then _Callbacks.Add(callback)
            End SyncLock
        End Sub

        Public Sub UnregisterCallback(callback As IAutoPlayerEngineCallback)
            SyncLock _CallbacksLock
                _Callbacks.Remove(callback)
            End SyncLock
        End Sub

        Friend Function GetCallbacks() As IEnumerable(Of IAutoPlayerEngineCallback)
            SyncLock _CallbacksLock
                Return _Callbacks.ToList
            End SyncLock
        End Function

        ''' <summary>
        ''' Hands an event to every registered callback; one that throws does not stop the others.
        ''' </summary>
        Friend Sub NotifyCallbacks(action As Action(Of IAutoPlayerEngineCallback))
            For Each cb In GetCallbacks()
                Try
                    action(cb)
                Catch ex As Exception
                    ___BRDebug.AppendException(ex)
                End Try
            Next
        End Sub

    End Class

End Namespace
