' Holds the settings for a smooth-edit duck as bindable properties: a duck level in dB, an
' optional fade down and fade up with their durations in seconds, and a choice for where the extro
' is set. Each setter stores the value and raises PropertyChanged with the property's name only
' when the value differs, so bound controls refresh without redundant notifications. Defaults are
' -12 dB, fade down on at 0.5 s, fade up off at 0.5 s, and the extro set to the fade-down finish.
Imports System.ComponentModel

Public Class SmoothEditDuckParams
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Declared Protected Friend so that subclasses and code in the same assembly can raise
    ''' notifications; RaiseEvent does nothing when no handler is attached.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Private _DuckdB As Double = -12
    Public Property DuckdB As Double
        Get
            Return _DuckdB
        End Get
        Set
            ' Double.Equals treats NaN as equal to NaN, so setting NaN twice in a row raises the
            ' event only once.
            If Not _DuckdB.Equals(value) Then
                _DuckdB = value
                NotifyPropertyChanged(NameOf(DuckdB))
            End If
        End Set
    End Property

    Private _UseFadeDown As Boolean = True
    Public Property UseFadeDown As Boolean
        Get
            Return _UseFadeDown
        End Get
        Set
            If Not _UseFadeDown.Equals(value) Then
                _UseFadeDown = value
                NotifyPropertyChanged(NameOf(UseFadeDown))
            End If
        End Set
    End Property

    Private _FadeDownDurationSeconds As Double = 0.5
    Public Property FadeDownDurationSeconds As Double
        Get
            Return _FadeDownDurationSeconds
        End Get
        Set
            If Not _FadeDownDurationSeconds.Equals(value) Then
                _FadeDownDurationSeconds = value
                NotifyPropertyChanged(NameOf(FadeDownDurationSeconds))
            End If
        End Set
    End Property

    Private _UseFadeUp As Boolean = False
    Public Property UseFadeUp As Boolean
        Get
            Return _UseFadeUp
        End Get
        Set
            If Not _UseFadeUp.Equals(value) Then
                _UseFadeUp = value
                NotifyPropertyChanged(NameOf(UseFadeUp))
            End If
        End Set
    End Property

    Private _FadeUpDurationSeconds As Double = 0.5
    Public Property FadeUpDurationSeconds As Double
        Get
            Return _FadeUpDurationSeconds
        End Get
        Set
            If Not _FadeUpDurationSeconds.Equals(value) Then
                _FadeUpDurationSeconds = value
                NotifyPropertyChanged(NameOf(FadeUpDurationSeconds))
            End If
        End Set
    End Property

    Public Enum SetExtroEnum
        Leave
        SetToFadeDownFinish
        SetToFadeUpFinish
    End Enum

    ''' <summary>
    ''' The default is not the enum's zero member Leave, so a new instance starts with
    ''' SetToFadeDownFinish.
    ''' </summary>
    Private _SetExtro As SetExtroEnum = SetExtroEnum.SetToFadeDownFinish
    Public Property SetExtro As SetExtroEnum
        Get
            Return _SetExtro
        End Get
        Set
            If Not _SetExtro.Equals(value) Then
                _SetExtro = value
                NotifyPropertyChanged(NameOf(SetExtro))
            End If
        End Set
    End Property

End Class
