''' <summary>
''' Holds recorder display and level-trigger preferences on top of PreferencesBase. By default the
''' VU bars and waveform are shown, the detailed view is off, and a level trigger is enabled at 10
''' percent. Setters notify through the inherited NotifyPropertyChanged only when Equals reports a
''' change. GetPreferenceMetrics copies all five values into the metrics dictionary.
''' </summary>
Public Class RecorderPreferences
    Inherits PreferencesBase


    Private _ShowVuBars As Boolean = True

    Public Property ShowVuBars() As Boolean
        Get
            Return Me._ShowVuBars
        End Get
        Set(ByVal value As Boolean)
            If Not Me._ShowVuBars.Equals(value) Then
                Me._ShowVuBars = value
                Me.NotifyPropertyChanged("ShowVuBars")
            End If
        End Set
    End Property

    Private _DetailedView As Boolean = False
    ''' <summary>
    ''' gets or sets a detailed view of the vu meter 
    ''' </summary>
    Public Property DetailedView() As Boolean
        Get
            Return Me._DetailedView
        End Get
        Set(value As Boolean)
            If Not Me._DetailedView.Equals(value) Then
                Me._DetailedView = value
                Me.NotifyPropertyChanged("DetailedView")
            End If
        End Set
    End Property
    Private _ShowWaveForm As Boolean = True

    ''' <summary>
    ''' indicate whether we should draw the waveform to reflect the currently recording audio
    ''' </summary>
    Public Property ShowWaveForm() As Boolean
        Get
            Return Me._ShowWaveForm
        End Get
        Set(ByVal value As Boolean)
            If Not Me._ShowWaveForm.Equals(value) Then
                Me._ShowWaveForm = value
                Me.NotifyPropertyChanged("ShowWaveForm")
            End If
        End Set
    End Property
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

    ''' <summary>
    ''' The name suggests a percentage and the default is 10.0. The setter applies no range limits,
    ''' so any Single, including a negative one, is stored.
    ''' </summary>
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

    ''' <summary>
    ''' CInt turns the flags into -1 for True and 0 for False. The Single percentage is widened to
    ''' Double unchanged, so the default reports 10 under levelTriggerThreshold. Keys are written
    ''' exactly as spelled, including the capitalised DetailedView, and Add throws if any key is
    ''' already present.
    ''' </summary>
    Public Overrides Sub GetPreferenceMetrics(props As Dictionary(Of String, String), metrics As Dictionary(Of String, Double))
        metrics.Add("showVuBars", CInt(Me.ShowVuBars))
        metrics.Add("DetailedView", CInt(Me.DetailedView))
        metrics.Add("showWaveForm", CInt(Me.ShowWaveForm))
        metrics.Add("useLevelTrigger", CInt(Me.UseLevelTrigger))
        metrics.Add("levelTriggerThreshold", Me.LevelTriggerPercent)
    End Sub


End Class
