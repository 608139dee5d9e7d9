Imports System.Globalization
Imports System.Speech.Synthesis
Public Class FullVoiceInformation
    ''' <summary>
    ''' Leaves every field at its default, for callers that fill the properties themselves.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' The local voice name serves as both selector and label. Its Gender is already a
    ''' System.Speech VoiceGender, so it is copied as is.
    ''' </summary>
    Public Sub New(fromLocalVoice As VoiceInfo)
        If fromLocalVoice IsNot Nothing Then
            Reference = fromLocalVoice.Name
            DisplayName = fromLocalVoice.Name
            Gender = fromLocalVoice.Gender
            HasStyles = False
            Try
                Locale = fromLocalVoice.Culture.Name
                Language = fromLocalVoice.Culture.DisplayName
            Catch ex As Exception

            End Try
        End If
    End Sub

    Public Sub New(fromAzureVoice As Microsoft.CognitiveServices.Speech.VoiceInfo)
        If fromAzureVoice IsNot Nothing Then
            Reference = fromAzureVoice.ShortName
            DisplayName = fromAzureVoice.LocalName
            Select Case fromAzureVoice.Gender
                Case Microsoft.CognitiveServices.Speech.SynthesisVoiceGender.Male
                    Gender = VoiceGender.Male
                Case Microsoft.CognitiveServices.Speech.SynthesisVoiceGender.Female
                    Gender = VoiceGender.Female
                Case Microsoft.CognitiveServices.Speech.SynthesisVoiceGender.Unknown
                    Gender = VoiceGender.NotSet
                Case Else
                    Gender = VoiceGender.NotSet
            End Select
            ' A null style list, an empty list or a null first entry means no styles. Otherwise
            ' styles exist when the first entry is not blank or there is more than one. So {""}
            ' gives False, while {"cheerful"} or {"", "sad"} give True and replace Styles with a
            ' copy of the list.
            If fromAzureVoice?.StyleList?.FirstOrDefault Is Nothing Then
                HasStyles = False
            Else
                HasStyles = String.IsNullOrWhiteSpace(fromAzureVoice.StyleList.FirstOrDefault) = False OrElse fromAzureVoice.StyleList.Count > 1
                If HasStyles = True Then
                    _Styles = fromAzureVoice.StyleList.ToList
                End If
            End If

            Try
                ' GetCultureInfo throws for an unknown locale name, and the catch leaves Locale
                ' and Language empty.
                Dim ci As CultureInfo = System.Globalization.CultureInfo.GetCultureInfo(fromAzureVoice.Locale)
                Locale = ci.Name
                Language = ci.DisplayName
            Catch ex As Exception

            End Try

        End If
    End Sub

    Public Sub New(fromElevenLabsVoice As ElevenLabs.Voices.Voice)
        If fromElevenLabsVoice IsNot Nothing Then
            Reference = fromElevenLabsVoice.Id
            DisplayName = fromElevenLabsVoice.Name
            If fromElevenLabsVoice.Labels IsNot Nothing Then
                ' Gender matching ignores case, so "Male" maps to Male. A missing gender label
                ' keeps NotSet.
                If fromElevenLabsVoice.Labels.ContainsKey("gender") Then
                    Select Case fromElevenLabsVoice.Labels("gender").ToLower
                        Case "male"
                            Gender = VoiceGender.Male
                        Case "female"
                            Gender = VoiceGender.Female
                        Case Else
                            Gender = VoiceGender.NotSet
                    End Select
                End If
                If fromElevenLabsVoice.Labels.ContainsKey("accent") Then
                    ' The accent label is free text and is stored unchanged in both Locale and
                    ' Language, without a culture lookup.
                    Locale = fromElevenLabsVoice.Labels("accent")
                    Language = fromElevenLabsVoice.Labels("accent")
                End If

                If fromElevenLabsVoice.Labels.ContainsKey("description") Then
                    Dim sDescription As String = fromElevenLabsVoice.Labels("description")
                    ' Comparing with "" is true for any non-empty text and false for Nothing, so
                    ' blank labels add no suffix. With description "calm" and use case
                    ' "narration", a voice named Voice shows as "Voice (calm) (narration)".
                    If sDescription > "" Then
                        DisplayName &= " (" & sDescription & ")"
                    End If
                End If
                If fromElevenLabsVoice.Labels.ContainsKey("use case") Then
                    Dim sUseCase As String = fromElevenLabsVoice.Labels("use case")
                    If sUseCase > "" Then
                        DisplayName &= " (" & sUseCase & ")"
                    End If
                End If
            End If
        End If
    End Sub

    Public Sub New(gVoice As Google.Cloud.TextToSpeech.V1Beta1.Voice)
        If gVoice IsNot Nothing Then
            With gVoice
                Reference = gVoice.Name
                DisplayName = gVoice.Name
                ' Male, Female and Neutral append a localized bracketed gender text to the name.
                ' Unspecified and any unlisted value leave the name alone and the gender NotSet.
                Select Case gVoice.SsmlGender
                    Case Google.Cloud.TextToSpeech.V1Beta1.SsmlVoiceGender.Male
                        Gender = VoiceGender.Male
                        DisplayName &= " " & My.Resources.DatabaseResources.MaleWithBracketsText

                    Case Google.Cloud.TextToSpeech.V1Beta1.SsmlVoiceGender.Female
                        Gender = VoiceGender.Female
                        DisplayName &= " " & My.Resources.DatabaseResources.FemaleWithBracketsText

                    Case Google.Cloud.TextToSpeech.V1Beta1.SsmlVoiceGender.Neutral
                        Gender = VoiceGender.Neutral
                        DisplayName &= " " & My.Resources.DatabaseResources.NeutralWithBracketsText

                    Case Google.Cloud.TextToSpeech.V1Beta1.SsmlVoiceGender.Unspecified
                        Gender = VoiceGender.NotSet

                End Select

                ' Only the first language code is used. It is Nothing when the list is null or
                ' empty.
                LanguageCode = gVoice.LanguageCodes?.FirstOrDefault
                Try
                    ' If the code is Nothing or not a known culture, the catch copies the raw code
                    ' into Locale and Language instead.
                    Dim ci As CultureInfo = System.Globalization.CultureInfo.GetCultureInfo(LanguageCode)
                    Locale = ci.Name
                    Language = ci.DisplayName
                Catch ex As Exception
                    Locale = LanguageCode
                    Language = LanguageCode
                End Try

            End With
        End If
    End Sub

    ''' <summary>
    ''' Holds the source's voice identifier: the name for local and Google voices, ShortName for
    ''' Azure and Id for ElevenLabs.
    ''' </summary>
    Private _Reference As String = ""
    Public Property Reference As String
        Get
            Return _Reference
        End Get
        Set(value As String)
            _Reference = value
        End Set
    End Property

    Private _SubReference As String = ""
    Public Property SubReference As String
        Get
            Return _SubReference
        End Get
        Set(value As String)
            _SubReference = value
        End Set
    End Property

    Private _Locale As String = ""
    Public Property Locale As String
        Get
            Return _Locale
        End Get
        Set(value As String)
            _Locale = value
        End Set
    End Property

    Private _Language As String = ""
    Public Property Language As String
        Get
            Return _Language
        End Get
        Set(value As String)
            _Language = value
        End Set
    End Property

    ''' <summary>
    ''' Only the Google constructor sets this, and it may set Nothing in place of the empty default.
    ''' </summary>
    Private _LanguageCode As String = ""
    Public Property LanguageCode As String
        Get
            Return _LanguageCode
        End Get
        Set(value As String)
            _LanguageCode = value
        End Set
    End Property

    Private _DisplayName As String = ""
    Public Property DisplayName As String
        Get
            Return _DisplayName
        End Get
        Set(value As String)
            _DisplayName = value
        End Set
    End Property

    Private _Gender As VoiceGender = VoiceGender.NotSet
    Public Property Gender As VoiceGender
        Get
            Return _Gender
        End Get
        Set(value As VoiceGender)
            _Gender = value
        End Set
    End Property

    Private _HasStyles As Boolean
    Public Property HasStyles As Boolean
        Get
            Return _HasStyles
        End Get
        Set(value As Boolean)
            _HasStyles = value
        End Set
    End Property

    ''' <summary>
    ''' Created up front, and replaced only by the Azure constructor with a new list, so Styles is
    ''' never Nothing. The property is read-only, but callers can still change the returned list.
    ''' </summary>
    Private _Styles As New List(Of String)
    Public ReadOnly Property Styles As List(Of String)
        Get
            Return _Styles
        End Get
    End Property
End Class
