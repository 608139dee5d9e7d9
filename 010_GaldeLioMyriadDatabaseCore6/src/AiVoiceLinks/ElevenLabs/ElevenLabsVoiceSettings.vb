' Holds a voice's speed, speaker boost, similarity, stability and style settings, and raises
' PropertyChanged when one of them changes. Each numeric setter first passes the incoming value
' through ToRange with fixed bounds. It then stores the result and notifies only if that result
' differs from the current value, so assigning the current value again raises no event.
' SetToElevenLabsSettings fills the instance from a library VoiceSettings through these same
' setters.
Imports GaldeLio.Common6
Imports System.ComponentModel

Namespace AiVoiceLinks.ElevenLabs

Public Class ElevenLabsVoiceSettings
    Implements INotifyPropertyChanged

    Private _Speed As Double = 1
    Private _SpeakerBoost As Boolean = True
    Private _SimilarityBoost As Integer = 75
    Private _Stability As Integer = 50
    Private _StyleExaggeration As Integer = 0

    ''' <summary>
    ''' The settings a voice has when none are stored: the initial values above.
    ''' </summary>
    Public Shared Function CreateDefault() As ElevenLabsVoiceSettings
        Return New ElevenLabsVoiceSettings
    End Function

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Protected Friend, so code in this assembly and subclasses can raise the event; the argument
    ''' is the property name.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    <DefaultValue(1.0R)>
    Public Property Speed As Double
        Get
            Return _Speed
        End Get
        Set(value As Double)
            ' The 0.7 to 1.2 bounds apply before the comparison, so the stored and compared speed
            ' is the ToRange result.
            value = ToRange(value, 0.7, 1.2)
            If Not _Speed.Equals(value) Then
                _Speed = value
                NotifyPropertyChanged(NameOf(Speed))
            End If
        End Set
    End Property

    <DefaultValue(True)>
    Public Property SpeakerBoost As Boolean
        Get
            Return _SpeakerBoost
        End Get
        Set(value As Boolean)
            If Not _SpeakerBoost.Equals(value) Then
                _SpeakerBoost = value
                NotifyPropertyChanged(NameOf(SpeakerBoost))
            End If
        End Set
    End Property

    <DefaultValue(75)>
    Public Property SimilarityBoost As Integer
        Get
            Return _SimilarityBoost
        End Get
        Set(value As Integer)
            ' Similarity, stability and style all use 0 to 100 bounds.
            value = ToRange(value, 0, 100)
            If Not _SimilarityBoost.Equals(value) Then
                _SimilarityBoost = value
                NotifyPropertyChanged(NameOf(SimilarityBoost))
            End If
        End Set
    End Property

    <DefaultValue(50)>
    Public Property Stability As Integer
        Get
            Return _Stability
        End Get
        Set(value As Integer)
            value = ToRange(value, 0, 100)
            If Not _Stability.Equals(value) Then
                _Stability = value
                NotifyPropertyChanged(NameOf(Stability))
            End If
        End Set
    End Property

    <DefaultValue(0)>
    Public Property StyleExaggeration As Integer
        Get
            Return _StyleExaggeration
        End Get
        Set(value As Integer)
            value = ToRange(value, 0, 100)
            If Not _StyleExaggeration.Equals(value) Then
                _StyleExaggeration = value
                NotifyPropertyChanged(NameOf(StyleExaggeration))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stability and similarity arrive as fractions and are scaled to the 0 to 100 range: 0.75
    ''' times 100 gives 75. CInt rounds to the nearest integer, with halves going to the even one.
    ''' StyleExaggeration is not taken from settings and keeps its current value.
    ''' </summary>
    Public Sub SetToElevenLabsSettings(settings As Global.ElevenLabs.Voices.VoiceSettings)
        Me.Speed = settings.Speed
        Me.Stability = CInt(settings.Stability * 100)
        Me.SimilarityBoost = CInt(settings.SimilarityBoost * 100)
        Me.SpeakerBoost = settings.SpeakerBoost
    End Sub
End Class

End Namespace
