Imports System.ComponentModel
Imports System.IO

Namespace MyriadNewsDatabaseCore6.Capture

''' <summary>
''' News Capture's settings for one profile, kept in "News Capture v6\Settings.xml" in the
''' profile's folder: the news database it opens and how its window starts.
''' </summary>
Public Class CaptureSettings
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Shared by every profile: where the program keeps what isn't a profile's (such as the
    ''' updater's state).
    ''' </summary>
    Public Shared ReadOnly Property SharedHkcuRegistryKey As String = "SOFTWARE\GaldeLio\Profiles\(Shared)\Myriad v6\NewsCapture"

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Private Sub NotifyEditedPropertyChanged(propName As String)
        IsEdited = True
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Public Property ProfileName As String = ""

    ''' <summary>
    ''' True once a setting changed after the last load or save.
    ''' </summary>
    Public Property IsEdited As Boolean

    Private _InitialDatabase As String = ""
    ''' <summary>
    ''' The news database opened at start-up.
    ''' </summary>
    Public Property InitialDatabase As String
        Get
            Return _InitialDatabase
        End Get
        Set(value As String)
            If _InitialDatabase <> value Then
                _InitialDatabase = value
                NotifyEditedPropertyChanged(NameOf(InitialDatabase))
            End If
        End Set
    End Property

    Private _MinimiseToSystemTray As Boolean
    Public Property MinimiseToSystemTray As Boolean
        Get
            Return _MinimiseToSystemTray
        End Get
        Set(value As Boolean)
            If _MinimiseToSystemTray <> value Then
                _MinimiseToSystemTray = value
                NotifyEditedPropertyChanged(NameOf(MinimiseToSystemTray))
            End If
        End Set
    End Property

    Private _WebApiPort As Integer = 9190
    ''' <summary>
    ''' The port the program serves its web API on (status, start and stop of sources).
    ''' </summary>
    Public Property WebApiPort As Integer
        Get
            Return _WebApiPort
        End Get
        Set(value As Integer)
            If _WebApiPort <> value Then
                _WebApiPort = value
                NotifyEditedPropertyChanged(NameOf(WebApiPort))
            End If
        End Set
    End Property

    Private ReadOnly Property SettingsFilename As String
        Get
            Return $"{___BRGeneral.GetLocalFilesDirectory(ProfileName)}\News Capture v6\Settings.xml"
        End Get
    End Property

    ''' <summary>
    ''' Returns False, keeping the defaults, when the profile has no settings file yet or it can't
    ''' be read.
    ''' </summary>
    Public Function LoadProfile(profileName As String, silentMode As Boolean) As Boolean
        Me.ProfileName = If(profileName, "")
        Dim filename = SettingsFilename
        If Not File.Exists(filename) Then Return False
        Try
            Dim xdoc = XDocument.Load(filename)
            InitialDatabase = XmlFn.ReadSettingFromXml(xdoc, "./initialDatabase", "")
            MinimiseToSystemTray = XmlFn.ReadSettingFromXml(Of Boolean)(xdoc, "./minimiseToSystemTray", False)
            WebApiPort = XmlFn.ReadSettingFromXml(Of Integer)(xdoc, "./webApiPort", 9190)
            IsEdited = False
            Return True
        Catch ex As Exception
            ___BRDebug.ReportError($"reading the settings file '{filename}'", ex, silentMode)
            Return False
        End Try
    End Function

    Public Function SaveProfile() As Boolean
        Dim filename = SettingsFilename
        Try
            Directory.CreateDirectory(Path.GetDirectoryName(filename))
            Dim xdoc As New XDocument(New XElement("settings",
                                                   XmlFn.ToXElement(InitialDatabase, "initialDatabase"),
                                                   XmlFn.ToXElement(MinimiseToSystemTray, "minimiseToSystemTray"),
                                                   XmlFn.ToXElement(WebApiPort, "webApiPort")))
            xdoc.Save(filename)
            IsEdited = False
            Return True
        Catch ex As Exception
            ___BRDebug.ReportError($"saving the settings file '{filename}'", ex, False)
            Return False
        End Try
    End Function

End Class

End Namespace
