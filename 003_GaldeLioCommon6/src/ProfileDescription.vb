' Holds one profile's metadata: caption, type, image file and where the profile was found. Each
' property raises a change notification only when its value actually changes. LoadFromDirectory
' fills the caption and type from a profileDescription.xml in a profile folder and picks up a
' ProfileImage.png beside it. WriteToFolder saves the caption and type in the same XML layout, so
' those two values round-trip. LocationType and the image path are never written, so they come
' only from the code that builds the object or from the folder contents.
Imports System.ComponentModel
Imports System.Xml.Linq

Public Class ProfileDescription
    Implements INotifyPropertyChanged
    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Raises PropertyChanged with the given name; each setter calls it only after storing a
    ''' different value, so listeners read the new value.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Private _LocationType As LocationTypeFlags = LocationTypeFlags.Modern
    Public Property LocationType() As LocationTypeFlags
        Get
            Return Me._LocationType
        End Get
        Set(value As LocationTypeFlags)
            If Not Me._LocationType.Equals(value) Then
                Me._LocationType = value
                Me.NotifyPropertyChanged("LocationType")
            End If
        End Set
    End Property
    Public Property ProfileName() As String
        Get
            Return Me._ProfileName
        End Get
        Set
            ' When the stored value is Nothing the event fires even if the new value is also
            ' Nothing; otherwise an equal string leaves the field and listeners untouched.
            If Me._ProfileName Is Nothing OrElse Not Me._ProfileName.Equals(value) Then
                Me._ProfileName = value
                Me.NotifyPropertyChanged("ProfileName")
            End If
        End Set
    End Property
    Private _ProfileName As String
    Public Property Caption() As String
        Get
            Return Me._Caption
        End Get
        Set
            If Me._Caption Is Nothing OrElse Not Me._Caption.Equals(value) Then
                Me._Caption = value
                Me.NotifyPropertyChanged("Caption")
            End If
        End Set
    End Property
    Private _Caption As String
    Public Property ProfileImageFilename() As String
        Get
            Return Me._ProfileImageFilename
        End Get
        Set
            If Me._ProfileImageFilename Is Nothing OrElse Not Me._ProfileImageFilename.Equals(value) Then
                Me._ProfileImageFilename = value
                Me.NotifyPropertyChanged("ProfileImageFilename")
            End If
        End Set
    End Property
    Private _ProfileImageFilename As String
    Private _ProfileType As ProfileTypeEnum = ProfileTypeEnum.Local
    Public Property ProfileType() As ProfileTypeEnum
        Get
            Return Me._ProfileType
        End Get
        Set(value As ProfileTypeEnum)
            If Not Me._ProfileType.Equals(value) Then
                Me._ProfileType = value
                Me.NotifyPropertyChanged("ProfileType")
            End If
        End Set
    End Property
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Assigns through the properties, so each value passes its setter's change check, while
    ''' LocationType keeps its Modern default.
    ''' </summary>
    Public Sub New(profileType As ProfileTypeEnum, profileName As String, caption As String)
        Me.ProfileType = profileType
        Me.ProfileName = profileName
        Me.Caption = caption
    End Sub
    ''' <summary>
    ''' Returns True whenever the folder exists, even if neither the XML nor the image file is
    ''' present. Returns False for an empty path, a missing folder or any exception, which is
    ''' swallowed after whatever properties were already set.
    ''' </summary>
    Public Function LoadFromDirectory(path As String) As Boolean
        If String.IsNullOrEmpty(path) Then Return False
        Dim xmlFile As String = path + "\profileDescription.xml"
        Try
            If Not IO.Directory.Exists(path) Then Return False
            If IO.File.Exists(xmlFile) Then
                ' The root element must be named profileDescription; a file with another root
                ' leaves caption and type unchanged.
                Dim element As XElement = XDocument.Load(xmlFile).Elements(XName.Get("profileDescription")).FirstOrDefault
                If element IsNot Nothing Then
                    ' The third argument handed to ReadSettingFromXml is the current ProfileName
                    ' for the caption and Local for the type.
                    Me.Caption = XmlFn.ReadSettingFromXml(element, "caption", Me.ProfileName)
                    Me.ProfileType = XmlFn.ReadSettingFromXml(element, "profileType", ProfileTypeEnum.Local)
                End If
            End If
            Dim profileImageFile As String = IO.Path.Combine(path, "ProfileImage.png")
            If IO.File.Exists(profileImageFile) Then
                Me.ProfileImageFilename = profileImageFile
            End If
            Return True
        Catch ex As Exception

        End Try
        Return False
    End Function
    Public Function WriteToFolder(path As String, silentMode As Boolean) As Boolean
        If String.IsNullOrEmpty(path) Then Return False
        ' The folder must exist first; if CreateDirectory reports failure, nothing is written and
        ' False is returned.
        If Not SharedMethods.CreateDirectory(path, silentMode) Then Return False
        Dim xmlFile As String = path & "\profileDescription.xml"
        'create the xml document
        Dim xml As XElement = <profileDescription>
                                  <%= XmlFn.ToXElement(Me.Caption, "caption") %>
                                  <%= XmlFn.ToXElement(Me.ProfileType, "profileType") %>
                              </profileDescription>
        'now save the file
        Try
            ' Replaces any existing file completely; a write error is passed to ReportError with
            ' the caller's silentMode and yields False.
            IO.File.WriteAllText(xmlFile, xml.ToString)
            Return True
        Catch ex As Exception
            ReportError(String.Format("writing the Profile information to '{0}'", xmlFile), ex, silentMode)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Describes the locations where a profile exists
    ''' </summary>
    <Flags()> _
    Public Enum LocationTypeFlags As Integer
        ''' <summary>
        ''' Profile in the modern profiles location
        ''' </summary>
        Modern = 1
        ''' <summary>
        ''' Profile in legacy registry location(s)
        ''' </summary>
        LegacyRegistry = 4096
        ''' <summary>
        ''' All equals Modern Or LegacyRegistry (1 + 4096); SQL (2) is not part of it.
        ''' </summary>
        All = 4097
        ' Names callers use for the locations above
        Local = Modern
        Both = All
        NewsCapture6 = Modern
        ProfileImageFull = All
        ''' <summary>
        ''' Profile held in a database
        ''' </summary>
        SQL = 2
    End Enum
    Enum ProfileTypeEnum
        ''' <summary>
        ''' stored in a disk folder
        ''' </summary>
        Local
        ''' <summary>
        ''' stored in a network folder
        ''' </summary>
        Network
        Database
        Cloud = 4
    End Enum
End Class
