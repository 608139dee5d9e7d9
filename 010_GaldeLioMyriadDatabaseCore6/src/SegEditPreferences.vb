' Holds the segue editor preferences on top of PreferencesBase: a level trigger, automatic
' playback start, two whole-number time values and the last window rectangle. The System.Windows
' import supplies the Rect type used for that rectangle. Setters raise the inherited
' NotifyPropertyChanged only when the value changes. GetPreferenceMetrics reports every value
' except the window rectangle.
Imports System.Windows

Public Class SegEditPreferences
    Inherits PreferencesBase

    Private _UseLevelTrigger As Boolean = True

    Public Property UseLevelTrigger() As Boolean
        Get
            Return Me._UseLevelTrigger
        End Get
        Set(ByVal value As Boolean)
            If Not Me._UseLevelTrigger.Equals(value) Then
                Me._UseLevelTrigger = value
                Me.NotifyPropertyChanged("UseLevelTrigger")
            End If
        End Set
    End Property

    Private _LevelTriggerPercent As Single = 10.0F

    Public Property LevelTriggerPercent() As Single
        Get
            Return Me._LevelTriggerPercent
        End Get
        Set(ByVal value As Single)
            If Not Me._LevelTriggerPercent.Equals(value) Then
                Me._LevelTriggerPercent = value
                Me.NotifyPropertyChanged("LevelTriggerPercent")
            End If
        End Set
    End Property

    Private _AutoStartPlayback As Boolean = True

    Public Property AutoStartPlayback() As Boolean
        Get
            Return Me._AutoStartPlayback
        End Get
        Set(ByVal value As Boolean)
            If Not Me._AutoStartPlayback.Equals(value) Then
                Me._AutoStartPlayback = value
                Me.NotifyPropertyChanged("AutoStartPlayback")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The default is 10. No bounds are enforced, so zero or negative values are stored as given.
    ''' </summary>
    Private _PreviewTime As Integer = 10

    Public Property PreviewTime() As Integer
        Get
            Return Me._PreviewTime
        End Get
        Set(ByVal value As Integer)
            If Not Me._PreviewTime.Equals(value) Then
                Me._PreviewTime = value
                Me.NotifyPropertyChanged("PreviewTime")
            End If
        End Set
    End Property

    Private _ViewMarginSeconds As Integer = 10

    Public Property ViewMarginSeconds() As Integer
        Get
            Return Me._ViewMarginSeconds
        End Get
        Set(ByVal value As Integer)
            If Not Me._ViewMarginSeconds.Equals(value) Then
                Me._ViewMarginSeconds = value
                Me.NotifyPropertyChanged("ViewMarginSeconds")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The field holds the all-zero Rect until it is assigned. Rect.Equals compares position and
    ''' size, so writing back an identical rectangle raises no notification.
    ''' </summary>
    Private _LastSegueEditorWindowPosition As Rect

    Public Property LastSegueEditorWindowPosition() As Rect
        Get
            Return Me._LastSegueEditorWindowPosition
        End Get
        Set(ByVal value As Rect)
            If Not Me._LastSegueEditorWindowPosition.Equals(value) Then
                Me._LastSegueEditorWindowPosition = value
                Me.NotifyPropertyChanged("LastSegueEditorWindowPosition")
            End If
        End Set
    End Property


    ''' <summary>
    ''' CInt turns the Booleans into -1 or 0, and the Single and Integer values widen to Double, so
    ''' the defaults report 10 for levelTriggerPercent, previewTime and viewMarginSeconds. Add
    ''' throws if any of these keys is already present.
    ''' </summary>
    Public Overrides Sub GetPreferenceMetrics(props As Dictionary(Of String, String), metrics As Dictionary(Of String, Double))
        metrics.Add("useLevelTrigger", CInt(Me.UseLevelTrigger))
        metrics.Add("levelTriggerPercent", Me.LevelTriggerPercent)
        metrics.Add("autoStartPlayback", CInt(Me.AutoStartPlayback))
        metrics.Add("previewTime", Me.PreviewTime)
        metrics.Add("viewMarginSeconds", Me.ViewMarginSeconds)
    End Sub
End Class
