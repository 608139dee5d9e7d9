' Describes an output that writes files locally or publishes them to an FTP server.
' FileFtpOutputSettings holds the text encoding, FTP connection and proxy options, and a
' collection of per-file entries. Its ValidateSettings checks the FTP fields only when
' PublishToFtp is on, then passes that same flag to each FileFtpFileSettings entry so destination
' paths are checked against FTP rules. Each FileFtpFileSettings raises its own PropertyChanged and
' round-trips to a "file" XML element through LoadFromXElement and ToXElement, using matching
' element names in both directions.
Imports System.Collections.ObjectModel
Imports System.Xml.Linq
Imports System.ComponentModel
Imports GaldeLio.Common6

Namespace OCP.Outputs
Public Class FileFtpOutputSettings
    Inherits OcpOutputSettingsBase

    Public Sub New()
        OutputType = OutputTypeEnum.FileFtp
    End Sub

    Protected Overrides Function GetDefaultOutputTypeReference() As String
        Return "File/FTP"
    End Function

    ''' <summary>
    ''' Selects the character encoding for written files; the property defaults to UTF8 rather than
    ''' to the enum's first member.
    ''' </summary>
    Public Enum TextEncodingEnum
        ASCII
        UTF7
        UTF8
        Unicode
        UTF32
    End Enum
    Private _TextEncoding As TextEncodingEnum = TextEncodingEnum.UTF8
    Public Property TextEncoding() As TextEncodingEnum
        Get
            Return _TextEncoding
        End Get
        Set(ByVal value As TextEncodingEnum)
            If Not _TextEncoding.Equals(value) Then
                _TextEncoding = value
                NotifyPropertyChanged("TextEncoding")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Each member carries its URL scheme prefix as a Description attribute. The property below is
    ''' not initialised, so it starts at Ftp, the zero-valued member.
    ''' </summary>
    Public Enum FtpProtocolEnum
        <Description("ftp://")>
        Ftp

        <Description("ftps://")>
        Ftps
    End Enum
    Private _ftpProtocol As FtpProtocolEnum
    Public Property FtpProtocol() As FtpProtocolEnum
        Get
            Return _ftpProtocol
        End Get
        Set(ByVal value As FtpProtocolEnum)
            If Not _ftpProtocol.Equals(value) Then
                _ftpProtocol = value
                NotifyPropertyChanged("FtpProtocol")
            End If
        End Set
    End Property

    ''' <summary>
    ''' When false, ValidateSettings skips the server and proxy checks, and the file entries are
    ''' validated as local paths.
    ''' </summary>
    Private _PublishToFtp As Boolean
    Public Property PublishToFtp() As Boolean
        Get
            Return _PublishToFtp
        End Get
        Set(ByVal value As Boolean)
            If Not _PublishToFtp.Equals(value) Then
                _PublishToFtp = value
                NotifyPropertyChanged("PublishToFtp")
            End If
        End Set
    End Property

    Private _FtpServer As String
    Public Property FtpServer() As String
        Get
            Return _FtpServer
        End Get
        Set(ByVal value As String)
            If _FtpServer Is Nothing OrElse Not _FtpServer.Equals(value) Then
                _FtpServer = value
                NotifyPropertyChanged("FtpServer")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Defaults to the standard FTP control port 21. No check is made on this value, and none on
    ''' ProxyPort, which starts at 0.
    ''' </summary>
    Private _FtpPort As Integer = 21
    Public Property FtpPort() As Integer
        Get
            Return _FtpPort
        End Get
        Set(ByVal value As Integer)
            If Not _FtpPort.Equals(value) Then
                _FtpPort = value
                NotifyPropertyChanged("FtpPort")
            End If
        End Set
    End Property

    Private _UsePassiveMode As Boolean = True
    Public Property UsePassiveMode() As Boolean
        Get
            Return _UsePassiveMode
        End Get
        Set(ByVal value As Boolean)
            If Not _UsePassiveMode.Equals(value) Then
                _UsePassiveMode = value
                NotifyPropertyChanged("UsePassiveMode")
            End If
        End Set
    End Property

    Private _UseProxyServer As Boolean
    Public Property UseProxyServer() As Boolean
        Get
            Return _UseProxyServer
        End Get
        Set(ByVal value As Boolean)
            If Not _UseProxyServer.Equals(value) Then
                _UseProxyServer = value
                NotifyPropertyChanged("UseProxyServer")
            End If
        End Set
    End Property

    Private _ProxyServer As String
    Public Property ProxyServer() As String
        Get
            Return _ProxyServer
        End Get
        Set(ByVal value As String)
            If _ProxyServer Is Nothing OrElse Not _ProxyServer.Equals(value) Then
                _ProxyServer = value
                NotifyPropertyChanged("ProxyServer")
            End If
        End Set
    End Property

    Private _ProxyPort As Integer
    Public Property ProxyPort() As Integer
        Get
            Return _ProxyPort
        End Get
        Set(ByVal value As Integer)
            If Not _ProxyPort.Equals(value) Then
                _ProxyPort = value
                NotifyPropertyChanged("ProxyPort")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Defaults to true, while OverwriteFiles starts false.
    ''' </summary>
    Private _CopyAdditionalFiles As Boolean = True
    Public Property CopyAdditionalFiles() As Boolean
        Get
            Return _CopyAdditionalFiles
        End Get
        Set(ByVal value As Boolean)
            If Not _CopyAdditionalFiles.Equals(value) Then
                _CopyAdditionalFiles = value
                NotifyPropertyChanged("CopyAdditionalFiles")
            End If
        End Set
    End Property

    Private _OverwriteFiles As Boolean
    Public Property OverwriteFiles() As Boolean
        Get
            Return _OverwriteFiles
        End Get
        Set(ByVal value As Boolean)
            If Not _OverwriteFiles.Equals(value) Then
                _OverwriteFiles = value
                NotifyPropertyChanged("OverwriteFiles")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Starts as an empty collection. The setter compares references, so it notifies only when a
    ''' different collection instance is assigned; adding or removing items raises the collection's
    ''' own change events instead.
    ''' </summary>
    Private _Files As New ObservableCollection(Of FileFtpFileSettings)
    Public Property Files() As ObservableCollection(Of FileFtpFileSettings)
        Get
            Return _Files
        End Get
        Set(ByVal value As ObservableCollection(Of FileFtpFileSettings))
            If _Files Is Nothing OrElse Not _Files.Equals(value) Then
                _Files = value
                NotifyPropertyChanged("Files")
            End If
        End Set
    End Property

    ''' <summary>
    ''' All failures here are thrown as a plain Exception with a resource message, and the first
    ''' failing check ends validation.
    ''' </summary>
    Public Overrides Sub ValidateSettings()
        If PublishToFtp Then
            If String.IsNullOrWhiteSpace(FtpServer) Then Throw New Exception(My.Resources.OCPResources.YouHaveNotSpecifiedAnFtpServerText)
            ' FtpServer must be a bare host name. For example, "ftp.example/uploads" is rejected
            ' because it contains a slash; the folder belongs in each file's DestinationFile
            ' instead.
            If FtpServer.Contains("/") OrElse FtpServer.Contains("\") Then Throw New Exception(My.Resources.OCPResources.FtpServerMustBeFtpServerNameOnlyMustNotContainAnyPathInformationText)
            If UseProxyServer Then
                If String.IsNullOrWhiteSpace(ProxyServer) Then Throw New Exception(My.Resources.OCPResources.YouHaveNotSpecifiedAnFtpProxyServerText)
            End If
        End If
        ' Every entry is validated even when PublishToFtp is false, because source and destination
        ' must never be blank; only the FTP-specific path rules depend on the flag.
        For Each f In Files
            f.ValidateSettings(PublishToFtp)
        Next
    End Sub
End Class

''' <summary>
''' Settings for one file copied from SourceFile to DestinationFile. It raises its own
''' PropertyChanged because it does not derive from the output settings base class.
''' </summary>
Public Class FileFtpFileSettings
    Implements INotifyPropertyChanged
    Public Event PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Protected Friend, so subclasses and code in this assembly can raise notifications for any
    ''' property name.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
    End Sub

    Private _SourceFile As String
    Public Property SourceFile() As String
        Get
            Return _SourceFile
        End Get
        Set(ByVal value As String)
            If _SourceFile Is Nothing OrElse Not _SourceFile.Equals(value) Then
                _SourceFile = value
                NotifyPropertyChanged("SourceFile")
            End If
        End Set
    End Property

    Private _DestinationFile As String
    Public Property DestinationFile() As String
        Get
            Return _DestinationFile
        End Get
        Set(ByVal value As String)
            If _DestinationFile Is Nothing OrElse Not _DestinationFile.Equals(value) Then
                _DestinationFile = value
                NotifyPropertyChanged("DestinationFile")
            End If
        End Set
    End Property

    Private _CreateNumberedVersions As Boolean
    Public Property CreateNumberedVersions() As Boolean
        Get
            Return _CreateNumberedVersions
        End Get
        Set(ByVal value As Boolean)
            If Not _CreateNumberedVersions.Equals(value) Then
                _CreateNumberedVersions = value
                NotifyPropertyChanged("CreateNumberedVersions")
            End If
        End Set
    End Property

    Private _AddRefreshTag As Boolean
    Public Property AddRefreshTag() As Boolean
        Get
            Return _AddRefreshTag
        End Get
        Set(ByVal value As Boolean)
            If Not _AddRefreshTag.Equals(value) Then
                _AddRefreshTag = value
                NotifyPropertyChanged("AddRefreshTag")
            End If
        End Set
    End Property

    Private _RefreshTagValue As Integer
    Public Property RefreshTagValue() As Integer
        Get
            Return _RefreshTagValue
        End Get
        Set(ByVal value As Integer)
            If Not _RefreshTagValue.Equals(value) Then
                _RefreshTagValue = value
                NotifyPropertyChanged("RefreshTagValue")
            End If
        End Set
    End Property

    Private _AddNoCacheTags As Boolean = True
    Public Property AddNoCacheTags() As Boolean
        Get
            Return _AddNoCacheTags
        End Get
        Set(ByVal value As Boolean)
            If Not _AddNoCacheTags.Equals(value) Then
                _AddNoCacheTags = value
                NotifyPropertyChanged("AddNoCacheTags")
            End If
        End Set
    End Property

    ''' <summary>
    ''' A Nothing element is ignored and every current value is kept. Otherwise each value is set
    ''' through its property, so PropertyChanged fires for each one that changes. A missing element
    ''' falls back to the default given in the call, so a missing refreshTagValue loads as 30 even
    ''' though a newly constructed instance starts at 0.
    ''' </summary>
    Public Sub LoadFromXElement(ByVal el As XElement)
        If el IsNot Nothing Then
            'Read settings
            '   source location
            Me.SourceFile = ReadSettingFromXml(el, "sourceFile", "")
            '   destination location
            Me.DestinationFile = ReadSettingFromXml(el, "destinationFile", "")
            '   numbered versions
            Me.CreateNumberedVersions = ReadSettingFromXml(Of Boolean)(el, "createNumberedVersions", False)
            '   add refresh tag
            Me.AddRefreshTag = ReadSettingFromXml(Of Boolean)(el, "addRefreshTag", False)
            '   add no cache tags
            Me.AddNoCacheTags = ReadSettingFromXml(Of Boolean)(el, "addNoCacheTags", True)
            '   refresh tag
            Me.RefreshTagValue = ReadSettingFromXml(Of Integer)(el, "refreshTagValue", 30)
            ' The fallback repeats the field initialiser's template exactly, so a file missing
            ' this element behaves the same as a new instance.
            Me.SimpleTextFormat = ReadSettingFromXml(el, "simpleTextFormat", "[(<OCP_NOW_ITEMTYPE>=Song)<OCP_NOW_ITEMTITLE> by <OCP_NOW_ARTISTNAMES>...<OCP_NOW_NOTES>][(<OCP_NOW_ITEMTYPE>!=Song)<OCP_NOW_ITEMTITLE>]")
        End If
    End Sub

    ''' <summary>
    ''' Writes the same element names that LoadFromXElement reads. String values go through
    ''' ToXElementCData, and booleans and the integer go through XmlFn.ToXElement.
    ''' </summary>
    Public Function ToXElement() As XElement
        Dim a As New XElement(XName.Get("file", ""))
        a.Add("")
        a.Add(ToXElementCData(SourceFile, XName.Get("sourceFile")))
        a.Add(ToXElementCData(DestinationFile, XName.Get("destinationFile")))
        a.Add(XmlFn.ToXElement(CreateNumberedVersions, XName.Get("createNumberedVersions")))
        a.Add(XmlFn.ToXElement(AddRefreshTag, XName.Get("addRefreshTag")))
        a.Add(XmlFn.ToXElement(AddNoCacheTags, XName.Get("addNoCacheTags")))
        a.Add(XmlFn.ToXElement(RefreshTagValue, XName.Get("refreshTagValue")))
        a.Add(ToXElementCData(SimpleTextFormat, XName.Get("simpleTextFormat")))
        Return a
    End Function

    ''' <summary>
    ''' isFtpServer is the parent's PublishToFtp flag. Blank source or destination is always an
    ''' error. This method can also change DestinationFile, so validation has a side effect on the
    ''' data.
    ''' </summary>
    Public Sub ValidateSettings(ByVal isFtpServer As Boolean)
        If String.IsNullOrWhiteSpace(SourceFile) Then Throw New Exception(My.Resources.OCPResources.SourceFileCannotBeEmptyText)
        If String.IsNullOrWhiteSpace(DestinationFile) Then Throw New Exception(My.Resources.OCPResources.DestinationFileCannotBeEmptyText)
        ' The colon check runs before the slash conversion. For example, "D:\site\index.html" is
        ' rejected, while "site\now\index.html" passes and is rewritten as "site/now/index.html"
        ' through the setter, which raises PropertyChanged.
        If isFtpServer Then
            'No devices on remote FTP servers
            If DestinationFile.Contains(":") Then Throw New Exception(My.Resources.OCPResources.DestinationFilenamesOnFtpServersCannotContainDriveLettersEGDMyfolderFileHtmlText)
            'Force use of proper paths
            DestinationFile = DestinationFile.Replace("\", "/")
        End If
    End Sub

#Region "SimpleText"
    ''' <summary>
    ''' The default template appears twice in this class, here and as the LoadFromXElement fallback,
    ''' so a change to it must be made in both places.
    ''' </summary>
    Private _SimpleTextFormat As String = "[(<OCP_NOW_ITEMTYPE>=Song)<OCP_NOW_ITEMTITLE> by <OCP_NOW_ARTISTNAMES>...<OCP_NOW_NOTES>][(<OCP_NOW_ITEMTYPE>!=Song)<OCP_NOW_ITEMTITLE>]"
    Public Property SimpleTextFormat() As String
        Get
            Return _SimpleTextFormat
        End Get
        Set(ByVal value As String)
            If _SimpleTextFormat Is Nothing OrElse Not _SimpleTextFormat.Equals(value) Then
                _SimpleTextFormat = value
                NotifyPropertyChanged("SimpleTextFormat")
            End If
        End Set
    End Property
#End Region
End Class
End Namespace
