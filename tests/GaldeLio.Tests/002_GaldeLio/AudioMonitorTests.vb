Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports GaldeLio.AudioMonitorCore6
Imports GaldeLio.Multimedia6
Imports Xunit

Namespace AudioMonitor
    Public Class AudioMonitorTests

        Public Sub New()
            InitDebugForTests()
        End Sub

        Private Shared Function FreePort() As Integer
            Dim listener As New TcpListener(IPAddress.Loopback, 0)
            listener.Start()
            Dim port = CType(listener.LocalEndpoint, IPEndPoint).Port
            listener.Stop()
            Return port
        End Function

        ''' <summary>
        ''' Feeds the same levels for a while, as a mixer reports them every few milliseconds.
        ''' </summary>
        Private Shared Sub Feed(monitor As AudioMonitorExternalMixer, level As Double, milliseconds As Integer)
            Dim until = Date.UtcNow.AddMilliseconds(milliseconds)
            Do
                monitor.SetLevels(New LevelsStructure(level, level), True)
                Thread.Sleep(10)
            Loop While Date.UtcNow < until
        End Sub

        Private Shared Function QuickSettings() As AudioMonitorSettings
            Dim settings As New AudioMonitorSettings With {.SilenceThreshold = 10, .SilenceLengthStart = TimeSpan.FromMilliseconds(300), .SilenceLengthEnd = TimeSpan.FromMilliseconds(200)}
            settings.Source.SourceType = AudioMonitorSource.SourceTypeEnum.ExternalMixerSource
            Return settings
        End Function

        <Fact>
        Public Sub ExternalMixer_DeclaresSilenceAfterItsThresholds()
            Dim monitor As New AudioMonitorExternalMixer(QuickSettings())
            Dim changes As New List(Of Boolean)
            AddHandler monitor.IsSilentChanged, Sub(sender, e) changes.Add(e.IsSilent)

            Feed(monitor, 50, 50)
            ' Quiet for less than the start period is no silence.
            Feed(monitor, 2, 150)
            Assert.False(monitor.IsSilent)
            Feed(monitor, 50, 50)
            Feed(monitor, 2, 450)
            Assert.True(monitor.IsSilent)
            Assert.NotEqual(Date.MinValue, monitor.LastSilenceStartUtc)

            ' A short burst of audio does not end it; audio for the end period does.
            Feed(monitor, 50, 80)
            Feed(monitor, 2, 50)
            Assert.True(monitor.IsSilent)
            Feed(monitor, 50, 350)
            Assert.False(monitor.IsSilent)
            Assert.True(monitor.LastSilenceEndUtc >= monitor.LastSilenceStartUtc)

            Assert.Equal(New Boolean() {True, False}, changes.ToArray)
        End Sub

        <Fact>
        Public Sub ExternalMixer_CapsLevelsAndLimitsHowOftenTheyApply()
            Dim monitor As New AudioMonitorExternalMixer(QuickSettings())
            Dim raised As New List(Of LevelsStructure)
            AddHandler monitor.LevelsChanged, Sub(sender, e) raised.Add(e.Levels)

            monitor.SetLevels(New LevelsStructure(150, -5))
            ' Within 75 ms of the last update a level is dropped unless forced.
            monitor.SetLevels(New LevelsStructure(30, 30))
            monitor.SetLevels(New LevelsStructure(40, 40), True)

            Assert.Equal(2, raised.Count)
            Assert.Equal(100, raised(0).LeftLevel)
            Assert.Equal(0, raised(0).RightLevel)
            Assert.Equal(40, monitor.Levels.LeftLevel)
        End Sub

        <Fact>
        Public Sub SharedTcpPort_SendsTheMonitorNameAndLevelsToListeners()
            Dim settings = QuickSettings()
            settings.UseShareTcpPort = True
            settings.ShareTcpPort = FreePort()
            settings.ConnectionCaption = "Studio A"
            Dim monitor As New AudioMonitorExternalMixer(settings)
            Assert.True(monitor.Startup())
            Try
                Using client As New TcpClient()
                    client.Connect(IPAddress.Loopback, settings.ShareTcpPort)
                    client.ReceiveTimeout = 5000
                    Dim reader As New StreamReader(client.GetStream())
                    Assert.Equal("MONITORNAME=Studio A", reader.ReadLine())

                    ' Levels go out on the log scale: 10 is 50 and 100 is 100.
                    Thread.Sleep(100)
                    monitor.SetLevels(New LevelsStructure(10, 100), True)
                    Assert.Equal("L=50,100", reader.ReadLine())
                End Using
            Finally
                monitor.Shutdown()
            End Try
        End Sub

        <Fact>
        Public Sub Settings_RoundTripThroughTheirXml()
            Dim settings = QuickSettings()
            settings.ConnectionCaption = "Studio B"
            settings.Source.RemoteTcpAddress = "studio-b"
            settings.Notification.EmailEnabled = True
            settings.Notification.EmailRecipients.Add(New Common6.Email.EmailAddress("desk@example.com"))
            settings.ApplicationOnSilenceStart.IsEnabled = True

            Dim copy As New AudioMonitorSettings
            Assert.True(copy.SetXml(settings.GetXml(False)))

            Assert.Equal(AudioMonitorSource.SourceTypeEnum.ExternalMixerSource, copy.Source.SourceType)
            Assert.Equal("studio-b", copy.Source.RemoteTcpAddress)
            Assert.Equal("Studio B", copy.ConnectionCaption)
            Assert.Equal(10, copy.SilenceThreshold)
            Assert.Equal(TimeSpan.FromMilliseconds(300), copy.SilenceLengthStart)
            Assert.True(copy.Notification.EmailEnabled)
            Assert.Equal("desk@example.com", copy.Notification.EmailRecipients.Single.Address)
            Assert.True(copy.ApplicationOnSilenceStart.IsEnabled)
            Assert.Equal(AudioMonitorSettings.XmlNamespace, settings.GetXml(False).Name.NamespaceName)

            ' With no caption of its own, a monitor shows the one its remote source reported.
            Dim remote As New AudioMonitorSettings With {.ReportedConnectionCaption = "Studio C"}
            Assert.Equal("Studio C", remote.ConnectionCaption)
            Assert.False(copy.SetXml(Nothing))
        End Sub

    End Class
End Namespace
