Imports System.ComponentModel
Imports GaldeLio.Multimedia6

Namespace AudioMonitorCore6

''' <summary>
''' A Visual-friendly wrapper around an AudioMonitor-class
''' </summary>
Public Class AudioMonitorViewModel
    Implements INotifyPropertyChanged

#Region "Constructors"
    Private Sub New()
    End Sub

    ''' <summary>
    ''' We MUST have an AudioMonitor submitted to us.
    ''' </summary>
    Sub New(newMonitor As AudioMonitorBase)
        ' This must come first because ConvertLevelToDisplay reads _AudioMonitor.Settings, and the
        ' assignment also attaches the event handlers.
        AudioMonitor = newMonitor
        With newMonitor
            ActualLevels = .Levels
            DisplaySilenceThresholdLog = ConvertLevelToDisplayLog(.Settings.SilenceThreshold)
        End With
    End Sub
#End Region

#Region "Properties"

    Private _DisplaySilenceThresholdLog As Double
    ''' <summary>
    ''' This is initialised from the monitor's settings in the constructor and is not recomputed
    ''' when those settings change.
    ''' </summary>
    Public Property DisplaySilenceThresholdLog As Double
        Get
            Return _DisplaySilenceThresholdLog
        End Get
        Set(value As Double)
            If _DisplaySilenceThresholdLog.Equals(value) = False Then
                _DisplaySilenceThresholdLog = value
                NotifyPropertyChanged("DisplaySilenceThresholdLog")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Where should we start showing "You're getting too loud" type of thing
    ''' </summary>
    Public ReadOnly Property WarningThresholdRatio As Double
        Get
            ' Without a monitor or settings, these fixed ratios stand in for the configured
            ' thresholds.
            If AudioMonitor?.Settings Is Nothing Then
                Return 0.8
            End If

            ' This gives a 0–1 ratio of the display range, on the same log scale as the meter
            ' levels.
            Return ConvertLevelToDisplayLog(AudioMonitor.Settings.WarningThreshold) / 100
        End Get
    End Property

    ''' <summary>
    ''' Where should we start showing "Watch out! you're pegging it" type of thing
    ''' </summary>
    Public ReadOnly Property DangerThresholdRatio As Double
        Get
            If AudioMonitor?.Settings Is Nothing Then
                Return 0.95
            End If

            Return ConvertLevelToDisplayLog(AudioMonitor.Settings.DangerThreshold) / 100
        End Get
    End Property

    ''' <summary>
    ''' The levels of the source itself
    ''' </summary>
    Private _ActualLevels As LevelsStructure
    Public Property ActualLevels As LevelsStructure
        Get
            Return _ActualLevels
        End Get
        Set(value As LevelsStructure)
            ' The display levels are set before the ActualLevels notification, so listeners of
            ' ActualLevels already see the matching display values.
            If _ActualLevels.Equals(value) = False Then
                _ActualLevels = value

                DisplayLeftLevel = ConvertLevelToDisplay(value.LeftLevelLog)
                DisplayRightLevel = ConvertLevelToDisplay(value.RightLevelLog)

                NotifyPropertyChanged("ActualLevels")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Our level, converted to our min/max range
    ''' </summary>
    Private _DisplayLeftLevel As Double
    Public Property DisplayLeftLevel As Double
        Get
            Return _DisplayLeftLevel
        End Get
        Private Set(value As Double)
            If _DisplayLeftLevel.Equals(value) = False Then
                _DisplayLeftLevel = value
                NotifyPropertyChanged("DisplayLeftLevel")
            End If
        End Set
    End Property

    Private _DisplayRightLevel As Double
    Public Property DisplayRightLevel As Double
        Get
            Return _DisplayRightLevel
        End Get
        Private Set(value As Double)
            If _DisplayRightLevel.Equals(value) = False Then
                _DisplayRightLevel = value
                NotifyPropertyChanged("DisplayRightLevel")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Is our line currently "Silent"?
    ''' </summary>
    Public ReadOnly Property IsSilent As Boolean
        Get
            If _AudioMonitor Is Nothing Then
                Return False
            Else
                Return _AudioMonitor.IsSilent
            End If
        End Get
    End Property

    Private WithEvents _AudioMonitor As AudioMonitorBase
    Public Property AudioMonitor As AudioMonitorBase
        Get
            Return _AudioMonitor
        End Get
        Set(value As AudioMonitorBase)
            ' When no monitor is held, the assignment and notification always happen, even for
            ' Nothing.
            If _AudioMonitor Is Nothing OrElse _AudioMonitor.Equals(value) = False Then
                _AudioMonitor = value
                NotifyPropertyChanged("AudioMonitor")
            End If
        End Set
    End Property

    Private Sub _AudioMonitor_LevelsChanged(sender As AudioMonitorBase, e As AudioMonitorBase.LevelsChangedEventArgs) _
    Handles _AudioMonitor.LevelsChanged
        ActualLevels = e.Levels
    End Sub

    ''' <summary>
    ''' I /have/ to do this here because I'm using measurements that are /outside of/ a given range.
    ''' </summary>
    Public Function ConvertLevelToDisplay(levelIn As Double) As Double

        Dim newVal As Double = levelIn

        ' This requires _AudioMonitor and its Settings to be set. With a minimum of 20 and a
        ' maximum of 80, an input of 50 gives 30/60*100 = 50. Inputs below the minimum give 0, but
        ' inputs above the maximum exceed 100. Equal limits divide by zero and give Infinity or
        ' NaN.
        With _AudioMonitor.Settings
            'convert between our thresholds
            newVal -= .MinimumDisplayLevel

            'bound the low to the actual beginning
            'get the whole to range from 0-100
            newVal = If(newVal < 0, 0, newVal)

            Return 100 * (newVal / (.MaximumDisplayLevel - .MinimumDisplayLevel))

        End With

    End Function

    Public Function ConvertLevelToDisplayLog(levelIn As Double) As Double
        ' Threshold settings are converted to log first, so they land on the same scale as
        ' LeftLevelLog and RightLevelLog.
        Return ConvertLevelToDisplay(Multimedia6.LevelsStructure.ConvertToLog(levelIn))
    End Function

#End Region
#Region "Properties Changed Stuff"
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' A property has changed
    ''' </summary>
    ''' <param name="propName">the name of the property changed</param>
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        ' Listeners are notified on whichever thread the setter ran.
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    ''' <summary>
    ''' IsSilent reads the monitor directly, so only the notification needs relaying.
    ''' </summary>
    Private Sub _AudioMonitor_IsSilentChanged(sender As AudioMonitorBase, e As AudioMonitorBase.SilentChangedEventArgs) Handles _AudioMonitor.IsSilentChanged
        NotifyPropertyChanged("IsSilent")
    End Sub

#End Region

End Class
End Namespace
