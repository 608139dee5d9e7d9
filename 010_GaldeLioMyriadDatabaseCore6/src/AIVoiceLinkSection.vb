' Describes one piece of an AI voice link: either script text with its own voice, style, settings
' and rate, or a marker between items. AiVoiceLinkItem stores a list of these as one JSON array in
' a LogItem note and joins their ScriptText into the full script. There are no JsonProperty
' attributes here, so the JSON uses the full property names. Renaming a property makes stored
' sections lose that value on load. Setters raise PropertyChanged only when the value changes.
Imports System.ComponentModel
Imports GaldeLio.MyriadMediaEngineCore6
Imports Newtonsoft.Json

Public Class AiVoiceLinkSection
    Implements INotifyPropertyChanged


    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal sectionType As SectionTypeEnum)
        MyBase.New()
        Me.SectionType = sectionType
    End Sub
    ''' <summary>
    ''' A null voiceReference is stored as "" to keep the field's empty-string default. voiceStyle
    ''' and rate are kept as given, null included, and SectionType stays Script.
    ''' </summary>
    Public Sub New(ByVal voiceReference As String, ByVal voiceStyle As String, ByVal rate As Nullable(Of Double))
        MyBase.New()
        Me.VoiceReference = If(voiceReference, "")
        Me.VoiceStyle = voiceStyle
        Me.Rate = rate
    End Sub
    ''' <summary>
    ''' ScriptText takes the script as given, so a null script replaces the "" default with Nothing.
    ''' </summary>
    Public Sub New(ByVal script As String)
        MyBase.New()
        Me.ScriptText = script
    End Sub

    Private _VoiceReference As String = ""
    Public Property VoiceReference() As String
        Get
            Return _VoiceReference
        End Get
        Set(value As String)
            If _VoiceReference Is Nothing OrElse Not _VoiceReference.Equals(value) Then
                _VoiceReference = value
                NotifyPropertyChanged("VoiceReference")
            End If
        End Set
    End Property
    Private _VoiceStyle As String
    Public Property VoiceStyle() As String
        Get
            Return _VoiceStyle
        End Get
        Set(value As String)
            If _VoiceStyle Is Nothing OrElse Not _VoiceStyle.Equals(value) Then
                _VoiceStyle = value
                NotifyPropertyChanged("VoiceStyle")
            End If
        End Set
    End Property

    Private _VoiceSettings As String
    Public Property VoiceSettings() As String
        Get
            Return _VoiceSettings
        End Get
        Set(value As String)
            If _VoiceSettings Is Nothing OrElse Not _VoiceSettings.Equals(value) Then
                _VoiceSettings = value
                NotifyPropertyChanged("VoiceSettings")
            End If
        End Set
    End Property

    Private _Rate As Nullable(Of Double)
    Public Property Rate() As Nullable(Of Double)
        Get
            Return _Rate
        End Get
        Set(value As Nullable(Of Double))
            ' While the stored rate is null, any assignment counts as a change and notifies, null
            ' included.
            If Not _Rate.HasValue OrElse Not _Rate.Equals(value) Then
                _Rate = value
                NotifyPropertyChanged("Rate")
            End If
        End Set
    End Property

    Private _SectionType As SectionTypeEnum
    Public Property SectionType() As SectionTypeEnum
        Get
            Return _SectionType
        End Get
        Set(value As SectionTypeEnum)
            If Not _SectionType.Equals(value) Then
                _SectionType = value
                NotifyPropertyChanged("SectionType")
            End If
        End Set
    End Property


    Private _ScriptText As String = ""
    Public Property ScriptText() As String
        Get
            Return _ScriptText
        End Get
        Set(value As String)
            If _ScriptText Is Nothing OrElse Not _ScriptText.Equals(value) Then
                _ScriptText = value
                NotifyPropertyChanged("ScriptText")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored in JSON as a number: Script is 0 and NextItemMarker is 1. A section built with the
    ''' parameterless constructor is a Script.
    ''' </summary>
    Public Enum SectionTypeEnum
        Script
        NextItemMarker
        ''' <summary>
        ''' An alias with the same value 1, so StartNextItem and NextItemMarker compare equal and
        ''' serialize the same.
        ''' </summary>
        StartNextItem = NextItemMarker
        ''' <summary>The name some callers give Script: a section of text spoken in its voice.</summary>
        VoiceSection = Script
    End Enum

End Class 'AiVoiceLinkSection
