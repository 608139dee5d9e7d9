Imports System.ComponentModel
Imports System.Xml.Linq
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Email

Namespace AudioMonitorCore6
''' <summary>
''' What a monitor listens to and when it calls a run of quiet audio a silence. Levels and thresholds
''' are linear 0 to 100 (as LevelsStructure.LeftLevel); the display range is on the log scale of
''' LevelsStructure.ConvertToLog. Stored as an audioMonitorSettings element by GetXml and SetXml.
''' </summary>
Public Class AudioMonitorSettings
    Implements INotifyPropertyChanged

    Public Const XmlNamespace As String = "http://schemas.galdelio.com/audioMonitor/2016/audioMonitorSettings"

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Public Property Source As New AudioMonitorSource
    Public Property Notification As New AudioMonitorNotificationSettings

    Private _ConnectionCaption As String = ""
    ''' <summary>
    ''' The name this monitor shows and shares; when none is set, the name a remote monitor
    ''' reported.
    ''' </summary>
    Public Property ConnectionCaption As String
        Get
            If String.IsNullOrWhiteSpace(_ConnectionCaption) Then Return ReportedConnectionCaption
            Return _ConnectionCaption
        End Get
        Set(value As String)
            If _ConnectionCaption <> value Then
                _ConnectionCaption = value
                NotifyPropertyChanged(NameOf(ConnectionCaption))
            End If
        End Set
    End Property

    Private _ReportedConnectionCaption As String = ""
    ''' <summary>
    ''' The name a remote monitor sent; kept while running, not stored.
    ''' </summary>
    Public Property ReportedConnectionCaption As String
        Get
            Return _ReportedConnectionCaption
        End Get
        Set(value As String)
            If _ReportedConnectionCaption <> value Then
                _ReportedConnectionCaption = value
                NotifyPropertyChanged(NameOf(ReportedConnectionCaption))
                NotifyPropertyChanged(NameOf(ConnectionCaption))
            End If
        End Set
    End Property

    Public Property SilenceThreshold As Double = 1
    Public Property WarningThreshold As Double = 50
    Public Property DangerThreshold As Double = 89
    Public Property SilenceLengthStart As TimeSpan = TimeSpan.FromSeconds(30)
    Public Property SilenceLengthEnd As TimeSpan = TimeSpan.FromSeconds(5)
    Public Property LevelUpdateInterval As TimeSpan = TimeSpan.FromMilliseconds(50)
    Public Property MinimumDisplayLevel As Double = 0
    Public Property MaximumDisplayLevel As Double = 100

    Public Property UseShareTcpPort As Boolean = False
    Public Property ShareTcpPort As Integer = 6950

    Public Property UrlOnSilenceStart As String = ""
    Public Property UrlOnSilenceEnd As String = ""
    Public Property ApplicationOnSilenceStart As New AudioMonitorApplicationSettings
    Public Property ApplicationOnSilenceEnd As New AudioMonitorApplicationSettings

    Public Property BDotRApiKey As String = ""

    Private _BDotRStationInfo As BroadcastDotRadio.BRStationInformation

    ''' <summary>
    ''' Reads the station that BDotRApiKey belongs to and keeps it for GetBDotRStationInfo; with no key,
    ''' or when the read fails, there is none.
    ''' </summary>
    Public Async Function ReadBDotRInfoAsync() As Task
        If String.IsNullOrWhiteSpace(BDotRApiKey) Then
            _BDotRStationInfo = Nothing
            Return
        End If
        Dim result = Await BroadcastDotRadio.ReadStationInformationAsync(BDotRApiKey)
        _BDotRStationInfo = result?.Result
    End Function

    Public Function GetBDotRStationInfo() As BroadcastDotRadio.BRStationInformation
        Return _BDotRStationInfo
    End Function

    Public Function GetBDotRArchiveUrlForDateTime(dateTimeUtc As Date) As String
        Return BroadcastDotRadio.GetBDotRArchiveUrlForDateTime(_BDotRStationInfo, dateTimeUtc)
    End Function

    ''' <summary>
    ''' The settings as an audioMonitorSettings element in XmlNamespace. includeRuntimeState adds the
    ''' caption a remote monitor reported, which SetXml reads back.
    ''' </summary>
    Public Function GetXml(includeRuntimeState As Boolean) As XElement
        Dim x As New XElement(XName.Get("audioMonitorSettings", XmlNamespace),
            New XElement("source",
                XmlFn.ToXElement(Source.SourceType, "sourceType"),
                XmlFn.ToXElement(Source.LineInDeviceId, "lineInDeviceId"),
                XmlFn.ToXElement(Source.LoopbackCaptureDeviceId, "loopbackCaptureDeviceId"),
                XmlFn.ToXElement(Source.RemoteTcpAddress, "remoteTcpAddress"),
                XmlFn.ToXElement(Source.RemoteTcpPort, "remoteTcpPort"),
                XmlFn.ToXElement(Source.ExternalMixerSourceReference, "externalMixerSourceReference"),
                XmlFn.ToXElement(Source.StreamUrl, "streamUrl")),
            XmlFn.ToXElement(_ConnectionCaption, "connectionCaption"),
            XmlFn.ToXElement(SilenceThreshold, "silenceThreshold"),
            XmlFn.ToXElement(WarningThreshold, "warningThreshold"),
            XmlFn.ToXElement(DangerThreshold, "dangerThreshold"),
            XmlFn.ToXElement(SilenceLengthStart, "silenceLengthStart"),
            XmlFn.ToXElement(SilenceLengthEnd, "silenceLengthEnd"),
            XmlFn.ToXElement(LevelUpdateInterval, "levelUpdateInterval"),
            XmlFn.ToXElement(MinimumDisplayLevel, "minimumDisplayLevel"),
            XmlFn.ToXElement(MaximumDisplayLevel, "maximumDisplayLevel"),
            XmlFn.ToXElement(UseShareTcpPort, "useShareTcpPort"),
            XmlFn.ToXElement(ShareTcpPort, "shareTcpPort"),
            XmlFn.ToXElement(UrlOnSilenceStart, "urlOnSilenceStart"),
            XmlFn.ToXElement(UrlOnSilenceEnd, "urlOnSilenceEnd"),
            ApplicationOnSilenceStart.GetXml("applicationOnSilenceStart"),
            ApplicationOnSilenceEnd.GetXml("applicationOnSilenceEnd"),
            XmlFn.ToXElement(BDotRApiKey, "bDotRApiKey"),
            Notification.GetXml())
        If includeRuntimeState Then x.Add(XmlFn.ToXElement(ReportedConnectionCaption, "reportedConnectionCaption"))
        Return x
    End Function

    ''' <summary>
    ''' Reads an element written by GetXml; what it lacks keeps its current value. Returns False for
    ''' Nothing.
    ''' </summary>
    Public Function SetXml(x As XElement) As Boolean
        If x Is Nothing Then Return False
        Dim s = x.Element("source")
        With Source
            .SourceType = s.ReadXmlValue("sourceType", .SourceType)
            .LineInDeviceId = s.ReadXmlValue("lineInDeviceId", .LineInDeviceId)
            .LoopbackCaptureDeviceId = s.ReadXmlValue("loopbackCaptureDeviceId", .LoopbackCaptureDeviceId)
            .RemoteTcpAddress = s.ReadXmlValue("remoteTcpAddress", .RemoteTcpAddress)
            .RemoteTcpPort = s.ReadXmlValue("remoteTcpPort", .RemoteTcpPort)
            .ExternalMixerSourceReference = s.ReadXmlValue("externalMixerSourceReference", .ExternalMixerSourceReference)
            .StreamUrl = s.ReadXmlValue("streamUrl", .StreamUrl)
        End With
        ConnectionCaption = x.ReadXmlValue("connectionCaption", _ConnectionCaption)
        ReportedConnectionCaption = x.ReadXmlValue("reportedConnectionCaption", ReportedConnectionCaption)
        SilenceThreshold = x.ReadXmlValue("silenceThreshold", SilenceThreshold)
        WarningThreshold = x.ReadXmlValue("warningThreshold", WarningThreshold)
        DangerThreshold = x.ReadXmlValue("dangerThreshold", DangerThreshold)
        SilenceLengthStart = x.ReadXmlValue("silenceLengthStart", SilenceLengthStart)
        SilenceLengthEnd = x.ReadXmlValue("silenceLengthEnd", SilenceLengthEnd)
        LevelUpdateInterval = x.ReadXmlValue("levelUpdateInterval", LevelUpdateInterval)
        MinimumDisplayLevel = x.ReadXmlValue("minimumDisplayLevel", MinimumDisplayLevel)
        MaximumDisplayLevel = x.ReadXmlValue("maximumDisplayLevel", MaximumDisplayLevel)
        UseShareTcpPort = x.ReadXmlValue("useShareTcpPort", UseShareTcpPort)
        ShareTcpPort = x.ReadXmlValue("shareTcpPort", ShareTcpPort)
        UrlOnSilenceStart = x.ReadXmlValue("urlOnSilenceStart", UrlOnSilenceStart)
        UrlOnSilenceEnd = x.ReadXmlValue("urlOnSilenceEnd", UrlOnSilenceEnd)
        ApplicationOnSilenceStart.SetXml(x.Element("applicationOnSilenceStart"))
        ApplicationOnSilenceEnd.SetXml(x.Element("applicationOnSilenceEnd"))
        BDotRApiKey = x.ReadXmlValue("bDotRApiKey", BDotRApiKey)
        Notification.SetXml(x.Element("notification"))
        Return True
    End Function
End Class

''' <summary>
''' Who is told of a silence: by e-mail, and through the station's cloud account.
''' </summary>
Public Class AudioMonitorNotificationSettings
    Public Property EmailEnabled As Boolean = False
    Public Property EmailServer As New EmailServerDetails
    Public Property EmailSender As New EmailAddress
    Public Property EmailRecipients As New EmailAddresses
    Public Property IncludeBRArchiveLinks As Boolean = False
    Public Property SendNotificationsViaBDotR As Boolean = False
    Public Property MyriadLoggingUrl As String = ""

    Public Function GetXml() As XElement
        Return New XElement("notification",
            XmlFn.ToXElement(EmailEnabled, "emailEnabled"),
            EmailServer.GetXml(),
            New XElement("emailSender", EmailSender.GetXml()),
            EmailRecipients.GetXml(),
            XmlFn.ToXElement(IncludeBRArchiveLinks, "includeBRArchiveLinks"),
            XmlFn.ToXElement(SendNotificationsViaBDotR, "sendNotificationsViaBDotR"),
            XmlFn.ToXElement(MyriadLoggingUrl, "myriadLoggingUrl"))
    End Function

    Public Sub SetXml(x As XElement)
        If x Is Nothing Then Return
        EmailEnabled = x.ReadXmlValue("emailEnabled", EmailEnabled)
        EmailServer.SetXml(x.Element("serverDetails"))
        EmailSender.SetXml(x.Element("emailSender")?.Element("emailAddress"))
        EmailRecipients.Clear()
        EmailRecipients.SetXml(x.Element("emailAddresses"))
        IncludeBRArchiveLinks = x.ReadXmlValue("includeBRArchiveLinks", IncludeBRArchiveLinks)
        SendNotificationsViaBDotR = x.ReadXmlValue("sendNotificationsViaBDotR", SendNotificationsViaBDotR)
        MyriadLoggingUrl = x.ReadXmlValue("myriadLoggingUrl", MyriadLoggingUrl)
    End Sub
End Class

''' <summary>
''' A program set to go with the start or end of a silence.
''' </summary>
Public Class AudioMonitorApplicationSettings
    Public Property IsEnabled As Boolean = False
    Public Property Filename As String = ""
    Public Property Arguments As String = ""

    Public Function GetXml(name As String) As XElement
        Return New XElement(name, XmlFn.ToXElement(IsEnabled, "isEnabled"), XmlFn.ToXElement(Filename, "filename"), XmlFn.ToXElement(Arguments, "arguments"))
    End Function

    Public Sub SetXml(x As XElement)
        If x Is Nothing Then Return
        IsEnabled = x.ReadXmlValue("isEnabled", IsEnabled)
        Filename = x.ReadXmlValue("filename", Filename)
        Arguments = x.ReadXmlValue("arguments", Arguments)
    End Sub

    ''' <summary>
    ''' Starts the program when it is enabled and named; False when it is not run or fails to start.
    ''' </summary>
    Public Async Function ExecuteAsync(silentMode As Boolean) As Task(Of Boolean)
        If Not IsEnabled OrElse String.IsNullOrWhiteSpace(Filename) Then Return False
        Try
            Await Task.Run(Sub() Process.Start(New ProcessStartInfo(Filename, If(Arguments, "")) With {.UseShellExecute = True}))
            Return True
        Catch ex As Exception
            ___BRDebug.ReportError(ex.Message, ex, silentMode)
            Return False
        End Try
    End Function
End Class
End Namespace
