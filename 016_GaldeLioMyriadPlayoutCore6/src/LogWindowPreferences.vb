Imports System.Windows

''' <summary>
''' Preferences for the log window of Myriad Schedule: where it was last placed, and its player bar.
''' </summary>
Public Class LogWindowPreferences
    Inherits TilePreferencesBase

    ''' <summary>
    ''' The last position and size of the window; a zero width means none was stored.
    ''' </summary>
    Private _LastPosition As Rect
    Property LastPosition As Rect
        Get
            Return _LastPosition
        End Get
        Set(value As Rect)
            If Not _LastPosition.Equals(value) Then
                _LastPosition = value
                NotifyPropertyChanged("LastPosition")
            End If
        End Set
    End Property

    Private _ScheduleShowPlayer As Boolean = True
    Property ScheduleShowPlayer As Boolean
        Get
            Return _ScheduleShowPlayer
        End Get
        Set(value As Boolean)
            If Not _ScheduleShowPlayer.Equals(value) Then
                _ScheduleShowPlayer = value
                NotifyPropertyChanged("ScheduleShowPlayer")
            End If
        End Set
    End Property

    Private _ScheduleBottomBarHeight As Double
    Property ScheduleBottomBarHeight As Double
        Get
            Return _ScheduleBottomBarHeight
        End Get
        Set(value As Double)
            If Not _ScheduleBottomBarHeight.Equals(value) Then
                _ScheduleBottomBarHeight = value
                NotifyPropertyChanged("ScheduleBottomBarHeight")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Whether the window's log view opens in the advanced (grid) display.
    ''' </summary>
    Private _AdvancedLogDisplayMode As Boolean
    Property AdvancedLogDisplayMode As Boolean
        Get
            Return _AdvancedLogDisplayMode
        End Get
        Set(value As Boolean)
            If Not _AdvancedLogDisplayMode.Equals(value) Then
                _AdvancedLogDisplayMode = value
                NotifyPropertyChanged("AdvancedLogDisplayMode")
            End If
        End Set
    End Property
    Public Overrides Sub GetPreferenceMetrics(props As Dictionary(Of String, String), metrics As Dictionary(Of String, Double))
        metrics.Add("scheduleShowPlayer", CInt(ScheduleShowPlayer))
    End Sub
End Class
