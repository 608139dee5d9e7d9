''' <summary>
''' Holds quick recorder preferences on top of PreferencesBase. There are five on/off switches, all
''' enabled by default, and two decibel thresholds with defaults of -45 and -55. Every setter
''' compares the new value with Equals and calls the inherited NotifyPropertyChanged only when the
''' value really changes, so assigning the same value raises nothing. GetPreferenceMetrics reports
''' only the five switches and leaves both thresholds out of the metrics.
''' </summary>
Public Class QuickRecorderPreferences
    Inherits PreferencesBase
    Private _AutoTopRecordings As Boolean = True

    Public Property AutoTopRecordings() As Boolean
        Get
            Return Me._AutoTopRecordings
        End Get
        Set(ByVal value As Boolean)
            If Not Me._AutoTopRecordings.Equals(value) Then
                Me._AutoTopRecordings = value
                Me.NotifyPropertyChanged("AutoTopRecordings")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The value is a Single in decibels, so it is normally zero or negative. The -45 default sits
    ''' 10 dB above the tail default of -55.
    ''' </summary>
    Private _AutoTopRecordingsThresholdDb As Single = -45.0F

    Public Property AutoTopRecordingsThresholdDb() As Single
        Get
            Return Me._AutoTopRecordingsThresholdDb
        End Get
        Set(ByVal value As Single)
            ' Single.Equals treats two NaN values as equal, so assigning NaN twice in a row raises
            ' only one notification.
            If Not Me._AutoTopRecordingsThresholdDb.Equals(value) Then
                Me._AutoTopRecordingsThresholdDb = value
                Me.NotifyPropertyChanged("AutoTopRecordingsThresholdDb")
            End If
        End Set
    End Property

    Private _AutoTailRecordings As Boolean = True

    Public Property AutoTailRecordings() As Boolean
        Get
            Return Me._AutoTailRecordings
        End Get
        Set(ByVal value As Boolean)
            If Not Me._AutoTailRecordings.Equals(value) Then
                Me._AutoTailRecordings = value
                Me.NotifyPropertyChanged("AutoTailRecordings")
            End If
        End Set
    End Property

    Private _AutoTailRecordingsThresholdDb As Single = -55.0F

    Public Property AutoTailRecordingsThresholdDb() As Single
        Get
            Return Me._AutoTailRecordingsThresholdDb
        End Get
        Set(ByVal value As Single)
            If Not Me._AutoTailRecordingsThresholdDb.Equals(value) Then
                Me._AutoTailRecordingsThresholdDb = value
                Me.NotifyPropertyChanged("AutoTailRecordingsThresholdDb")
            End If
        End Set
    End Property

    Private _NormaliseRecordings As Boolean = True

    Public Property NormaliseRecordings() As Boolean
        Get
            Return Me._NormaliseRecordings
        End Get
        Set(ByVal value As Boolean)
            If Not Me._NormaliseRecordings.Equals(value) Then
                Me._NormaliseRecordings = value
                Me.NotifyPropertyChanged("NormaliseRecordings")
            End If
        End Set
    End Property

    Private _CompandRecordings As Boolean = True

    Public Property CompandRecordings() As Boolean
        Get
            Return Me._CompandRecordings
        End Get
        Set(ByVal value As Boolean)
            If Not Me._CompandRecordings.Equals(value) Then
                Me._CompandRecordings = value
                Me.NotifyPropertyChanged("CompandRecordings")
            End If
        End Set
    End Property

    Private _AutoExtroRecordings As Boolean = True

    Public Property AutoExtroRecordings() As Boolean
        Get
            Return Me._AutoExtroRecordings
        End Get
        Set(ByVal value As Boolean)
            If Not Me._AutoExtroRecordings.Equals(value) Then
                Me._AutoExtroRecordings = value
                Me.NotifyPropertyChanged("AutoExtroRecordings")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Each flag goes through CInt, which in Visual Basic turns True into -1 and False into 0, so a
    ''' fully enabled object reports -1 for all five keys. Dictionary.Add throws ArgumentException
    ''' if metrics already holds one of these keys, so the caller must pass a dictionary without
    ''' them.
    ''' </summary>
    Public Overrides Sub GetPreferenceMetrics(props As Dictionary(Of String, String), metrics As Dictionary(Of String, Double))
        metrics.Add("autoExtroRecordings", CInt(Me.AutoExtroRecordings))
        metrics.Add("autoTailRecordings", CInt(Me.AutoTailRecordings))
        metrics.Add("autoTopRecordings", CInt(Me.AutoTopRecordings))
        metrics.Add("compandRecordings", CInt(Me.CompandRecordings))
        metrics.Add("normaliseRecordings", CInt(Me.NormaliseRecordings))
    End Sub


End Class
