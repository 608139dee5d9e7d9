Imports System.Windows
Imports System.Xml.Linq
Imports GaldeLio.Common6.Email
Imports NAudio.CoreAudioApi
Imports NAudio.Wave

Namespace AudioMonitorCore6
''' <summary>
''' Edits a copy of the monitor's settings; after OK, Settings holds the result.
''' </summary>
Partial Public Class AudioMonitorSettingsWindow
    Inherits Window

    Public ReadOnly Property Settings As New AudioMonitorSettings

    Public Sub New(settingsXml As XElement, showLoopBackDevices As Boolean, showNotifications As Boolean)
        InitializeComponent()
        Settings.SetXml(settingsXml)

        SourceTypeComboBox.ItemsSource = [Enum].GetValues(GetType(AudioMonitorSource.SourceTypeEnum))
        LineInDeviceComboBox.ItemsSource = Enumerable.Range(0, WaveIn.DeviceCount).Select(Function(i) WaveIn.GetCapabilities(i).ProductName).ToList
        If showLoopBackDevices Then
            Using enumerator As New MMDeviceEnumerator
                LoopbackDeviceComboBox.ItemsSource = enumerator.EnumerateAudioEndPoints(DataFlow.Render, DeviceState.Active).Select(Function(d) New KeyValuePair(Of String, String)(d.ID, d.FriendlyName)).ToList
            End Using
        Else
            LoopbackLabel.Visibility = Visibility.Collapsed
            LoopbackDeviceComboBox.Visibility = Visibility.Collapsed
        End If
        If Not showNotifications Then NotificationsGroup.Visibility = Visibility.Collapsed

        With Settings.Notification
            EmailPasswordBox.Password = .EmailServer.Password
            EmailSenderTextBox.Text = .EmailSender.Address
            EmailRecipientsTextBox.Text = String.Join("; ", .EmailRecipients.Select(Function(a) a.Address))
        End With
        DataContext = Settings
    End Sub

    Private Sub OkButton_Click(sender As Object, e As RoutedEventArgs)
        With Settings.Notification
            .EmailServer.Password = EmailPasswordBox.Password
            .EmailSender.Address = EmailSenderTextBox.Text.Trim
            .EmailRecipients.Clear()
            For Each address In EmailRecipientsTextBox.Text.Split({";"c, ","c}, StringSplitOptions.RemoveEmptyEntries)
                If address.Trim > "" Then .EmailRecipients.Add(New EmailAddress(address.Trim))
            Next
        End With
        DialogResult = True
    End Sub
End Class
End Namespace
