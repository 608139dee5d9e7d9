Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadDatabaseCore6.AiVoiceLinks.ElevenLabs

' The dialog for the ElevenLabs voice settings of a voice link or a station: speed, stability,
' similarity, style and speaker boost. It edits a copy; VoiceSettings holds the edited settings once
' OK is pressed.
Namespace AiVoiceLinks.ElevenLabs
    Public Class EditElevenLabsVoiceSettingsWindow
        Inherits Window

        Public Sub New(voiceSettings As ElevenLabsVoiceSettings, voice As FullVoiceInformation, aiVoiceLinkSettings As StationSettings.AiVoiceLinkSettingsClass)
            _VoiceSettings = If(voiceSettings IsNot Nothing, CloneObject.CloneEx(voiceSettings), New ElevenLabsVoiceSettings)
            Title = "ElevenLabs Voice Settings" & If(voice IsNot Nothing, " - " & voice.ToString(), "")
            SizeToContent = SizeToContent.WidthAndHeight
            ShowInTaskbar = False
            ResizeMode = ResizeMode.NoResize

            Dim fields As New StackPanel With {.Margin = New Thickness(10), .MinWidth = 320}
            AddSlider(fields, "Speed", NameOf(ElevenLabsVoiceSettings.Speed), 0.7, 1.2, 0.05)
            AddSlider(fields, "Stability (%)", NameOf(ElevenLabsVoiceSettings.Stability), 0, 100, 1)
            AddSlider(fields, "Similarity boost (%)", NameOf(ElevenLabsVoiceSettings.SimilarityBoost), 0, 100, 1)
            AddSlider(fields, "Style exaggeration (%)", NameOf(ElevenLabsVoiceSettings.StyleExaggeration), 0, 100, 1)
            Dim boostBox As New CheckBox With {.Content = "Speaker boost", .Margin = New Thickness(0, 8, 0, 0)}
            boostBox.SetBinding(CheckBox.IsCheckedProperty, New Binding(NameOf(ElevenLabsVoiceSettings.SpeakerBoost)) With {.Source = _VoiceSettings, .Mode = BindingMode.TwoWay})
            fields.Children.Add(boostBox)

            Dim defaultsButton As New Button With {.Content = "_Defaults", .MinWidth = 80, .Margin = New Thickness(0, 0, 6, 0)}
            AddHandler defaultsButton.Click, Sub()
                                                 Dim defaults = ElevenLabsVoiceSettings.CreateDefault()
                                                 With _VoiceSettings
                                                     .Speed = defaults.Speed
                                                     .Stability = defaults.Stability
                                                     .SimilarityBoost = defaults.SimilarityBoost
                                                     .StyleExaggeration = defaults.StyleExaggeration
                                                     .SpeakerBoost = defaults.SpeakerBoost
                                                 End With
                                             End Sub
            Dim okButton As New Button With {.Content = "_OK", .IsDefault = True, .MinWidth = 80, .Margin = New Thickness(0, 0, 6, 0)}
            AddHandler okButton.Click, Sub() DialogResult = True
            Dim cancelButton As New Button With {.Content = "_Cancel", .IsCancel = True, .MinWidth = 80}
            Dim buttons As New StackPanel With {.Orientation = Orientation.Horizontal, .HorizontalAlignment = HorizontalAlignment.Right, .Margin = New Thickness(10)}
            buttons.Children.Add(defaultsButton)
            buttons.Children.Add(okButton)
            buttons.Children.Add(cancelButton)
            Dim layout As New DockPanel
            DockPanel.SetDock(buttons, Dock.Bottom)
            layout.Children.Add(buttons)
            layout.Children.Add(fields)
            Content = layout
        End Sub

        Private ReadOnly _VoiceSettings As ElevenLabsVoiceSettings
        Public ReadOnly Property VoiceSettings As ElevenLabsVoiceSettings
            Get
                Return _VoiceSettings
            End Get
        End Property

        Private Sub AddSlider(fields As StackPanel, caption As String, propertyName As String, minimum As Double, maximum As Double, stepSize As Double)
            Dim label As New TextBlock With {.Margin = New Thickness(0, 8, 0, 2)}
            label.SetBinding(TextBlock.TextProperty, New Binding(propertyName) With {.Source = _VoiceSettings, .StringFormat = caption & ": {0}"})
            Dim slider As New Slider With {.Minimum = minimum, .Maximum = maximum, .SmallChange = stepSize, .LargeChange = stepSize * 5, .TickFrequency = stepSize, .IsSnapToTickEnabled = True}
            slider.SetBinding(Slider.ValueProperty, New Binding(propertyName) With {.Source = _VoiceSettings, .Mode = BindingMode.TwoWay})
            fields.Children.Add(label)
            fields.Children.Add(slider)
        End Sub

    End Class
End Namespace
