' Holds the configuration for sending news items to an output location, plus the values for one
' export run. SendToLocation stores destination, naming and audio settings and marks itself edited
' when a user-facing setting changes. It builds filenames by filling placeholders in
' FilenameFormat from a news item whose type matches ItemType. Options specific to a location sit
' in Settings as a SendToSettingsBase subclass, such as CMSSettings, which carries the categories
' to publish. SendToDefaultValues holds optional start and end offsets, and SendToParams carries a
' category reference and a UTC date range, raising PropertyChanged on each change.
Option Strict On
Option Explicit On
Option Infer Off

Imports System.ComponentModel
Imports System.IO
Imports System.Speech.Synthesis
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadDatabaseCore6.My.Resources
Imports GaldeLio.MyriadDatabaseCore6.News.Database
Imports GaldeLio.MyriadMediaEngineCore6.Enums
Imports GaldeLio.Multimedia6

Namespace News.SendTo

''' <summary>Settings for <see cref="SendToLocation.SendToFileTypeEnum.CustomCMS"/> Output directory</summary>
Public Class CMSSettings
    Inherits SendToSettingsBase

    ' Select Categories to add export to the Results for publishing.
    Private _PublishCategories As List(Of Category)

    ''' <summary>Select Categories to add export to the Results for publishing the Media at the <see cref="SendToLocation.FilePath"/>.</summary>
    Public Property PublishCategories As List(Of Category)
        Get
            Return _PublishCategories
        End Get
        Set(value As List(Of Category))
            ' Stores the caller's list itself, without copying or notifying, so later changes made
            ' through that list show up here.
            _PublishCategories = value
        End Set
    End Property

End Class

''' <summary>
''' Plain settings with no change notification; each date limit pairs a Use flag with an offset.
''' </summary>
Public Class SendToDefaultValues

    ''' <summary>Flag indicates if the send to operation should send items to this location starting from the supplied date.</summary>
    Private _UseStartDate As Boolean

    ''' <summary>Send to this location using items that are greater than the supplied date.</summary>
    ''' <remarks>Items are sent to this location starting with this date.</remarks>
    Public Property UseStartDate As Boolean
        Get
            Return _UseStartDate
        End Get
        Set(value As Boolean)
            _UseStartDate = value
        End Set
    End Property

    ''' <summary>The date when items are exported to a custom cms from.</summary>
    ''' <remarks>Items will be sent to this location commencing with this date.</remarks>
    Private _StartDateOffset As TimeSpan

    ''' <summary>Send to this location using items that are greater than the offset from 'now'.</summary>
    Public Property StartDateOffset As TimeSpan
        Get
            Return _StartDateOffset
        End Get
        Set(value As TimeSpan)
            _StartDateOffset = value
        End Set
    End Property

    ''' <summary>Send to this location using items that are less than the supplied date.</summary>
    ''' <remarks>Items are sent to this location closing with this date.</remarks>
    Private _UseEndDate As Boolean
    Public Property UseEndDate As Boolean
        Get
            Return _UseEndDate
        End Get
        Set(value As Boolean)
            _UseEndDate = value
        End Set
    End Property

    ''' <summary>The date when items are exported to a custom cms to.</summary>
    ''' <remarks>Items will be sent to this location closing with this date.</remarks>
    Private _EndDateOffset As TimeSpan

    ''' <summary>Send to this location using items that are less than the offset from 'now'.</summary>
    ''' <remarks>Items are sent to this location closing with this date.</remarks>
    Public Property EndDateOffset As TimeSpan
        Get
            Return _EndDateOffset
        End Get
        Set(value As TimeSpan)
            _EndDateOffset = value
        End Set
    End Property

End Class

''' <summary>
''' A configured destination whose IsEdited turns True on any change to a user-facing setting; only
''' assigning IsEdited directly clears it, and changes to ID or Settings do not set it.
''' </summary>
Public Class SendToLocation
    Implements INotifyPropertyChanged

    Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    ''' <summary>
    ''' Unlike NewsItemBase, there is no deserialization guard here, so every call marks the
    ''' location edited.
    ''' </summary>
    Protected Friend Sub NotifyEditedPropertyChanged(ByVal propName As String)
        IsEdited = True
        NotifyPropertyChanged(propName)
    End Sub

    Public Enum SendToFileTypeEnum
        <Description("Audio File")> AudioFile
        <Description("Transport File")> TransportFile
        <Description("Custom CMS")> CustomCMS
        ''' <summary>
        ''' An alias with the same underlying value as CustomCMS (2), so the two compare equal and
        ''' either can be stored.
        ''' </summary>
        CMS = CustomCMS
    End Enum

    Private _ID As Integer
    Public Property ID As Integer
        Get
            Return _ID
        End Get
        Set(value As Integer)
            If Not (_ID.Equals(value)) Then
                _ID = value
                NotifyPropertyChanged(NameOf(ID))
            End If
        End Set
    End Property

    Private _IsEdited As Boolean
    Public Property IsEdited As Boolean
        Get
            Return _IsEdited
        End Get
        Set(value As Boolean)
            If Not (_IsEdited.Equals(value)) Then
                _IsEdited = value
                NotifyPropertyChanged(NameOf(IsEdited))
            End If
        End Set
    End Property

    ''' <summary>Description of this location.</summary>
    Private _Description As String = DatabaseResources.UntitledSendToLocationText
    Public Property Description As String
        Get
            Return _Description
        End Get
        Set(value As String)
            ' While the field is Nothing, any assignment raises and marks the location edited,
            ' even assigning Nothing again; the other string setters below follow the same rule.
            If (_Description Is Nothing OrElse Not (_Description.Equals(value))) Then
                _Description = value
                NotifyEditedPropertyChanged(NameOf(Description))
            End If
        End Set
    End Property
    ''' <summary>Identifies which type of news item this location sends.</summary>
    Private _ItemType As GaldeLio.MyriadDatabaseCore6.News.Enums.NewsItemTypeEnum = GaldeLio.MyriadDatabaseCore6.News.Enums.NewsItemTypeEnum.Story
    Public Property ItemType As GaldeLio.MyriadDatabaseCore6.News.Enums.NewsItemTypeEnum
        Get
            Return _ItemType
        End Get
        Set(value As GaldeLio.MyriadDatabaseCore6.News.Enums.NewsItemTypeEnum)
            If Not (_ItemType.Equals(value)) Then
                _ItemType = value
                ' ItemType decides which news items GetFilename and GetFilenamePart accept; items
                ' of any other type get an empty string.
                NotifyEditedPropertyChanged(NameOf(ItemType))
            End If
        End Set
    End Property
    Private _FileType As SendToFileTypeEnum = SendToLocation.SendToFileTypeEnum.AudioFile
    Public Property FileType As SendToFileTypeEnum
        Get
            Return _FileType
        End Get
        Set(value As SendToFileTypeEnum)
            If Not (_FileType.Equals(value)) Then
                _FileType = value
                NotifyEditedPropertyChanged(NameOf(FileType))
                ' ExampleFilename is computed from these settings, so its change is announced
                ' alongside.
                NotifyPropertyChanged(NameOf(ExampleFilename))
            End If
        End Set
    End Property

    ''' <summary>
    ''' The default is MP3 at sample rate 44100, 2 channels and bit rate 256, with each number cast
    ''' into its enum type.
    ''' </summary>
    Private _AudioFormat As AudioFormat = New AudioFormat(AudioFormat.FormatTypeEnum.MP3,
                                                          CType(44100, AudioFormat.SamplerateEnum),
                                                          CType(2, AudioFormat.ChannelsEnum),
                                                          CType(256, AudioFormat.BitRateEnum))
    Public Property AudioFormat As AudioFormat
        Get
            Return _AudioFormat
        End Get
        Set(value As AudioFormat)
            ' AudioFormat.Equals decides whether a change is raised, and the change also announces
            ' AudioFormatSerialisation and ExampleFilename.
            If (_AudioFormat Is Nothing OrElse Not (_AudioFormat.Equals(value))) Then
                _AudioFormat = value
                NotifyEditedPropertyChanged(NameOf(AudioFormat))
                NotifyPropertyChanged(NameOf(AudioFormatSerialisation))
                NotifyPropertyChanged(NameOf(ExampleFilename))
            End If
        End Set
    End Property
    Public ReadOnly Property AudioFormatSerialisation As String
        Get
            ' Reads through the AudioFormat property, so AudioFormat must be set when this is
            ' read.
            Return AudioFormat.LegacySerialisation
        End Get
    End Property

    Private _FilePath As String = "C:\Temp"
    Public Property FilePath As String
        Get
            Return _FilePath
        End Get
        Set(value As String)
            If (_FilePath Is Nothing OrElse Not (_FilePath.Equals(value))) Then
                _FilePath = value
                NotifyEditedPropertyChanged(NameOf(FilePath))
                NotifyPropertyChanged(NameOf(ExampleFilename))
            End If
        End Set
    End Property

    Private _FilenamePrefix As String = "Audio "
    Public Property FilenamePrefix As String
        Get
            Return _FilenamePrefix
        End Get
        Set(value As String)
            If (_FilenamePrefix Is Nothing OrElse Not (_FilenamePrefix.Equals(value))) Then
                _FilenamePrefix = value
                NotifyEditedPropertyChanged(NameOf(FilenamePrefix))
                NotifyPropertyChanged(NameOf(ExampleFilename))
            End If
        End Set
    End Property

    Private _FilenameFormat As String = "<TITLE>"
    Public Property FilenameFormat As String
        Get
            Return _FilenameFormat
        End Get
        Set(value As String)
            If (_FilenameFormat Is Nothing OrElse Not (_FilenameFormat.Equals(value))) Then
                _FilenameFormat = value
                NotifyEditedPropertyChanged(NameOf(FilenameFormat))
                NotifyPropertyChanged(NameOf(ExampleFilename))
            End If
        End Set
    End Property

    Private _FilenameSuffix As String = " Export"
    Public Property FilenameSuffix As String
        Get
            Return _FilenameSuffix
        End Get
        Set(value As String)
            If (_FilenameSuffix Is Nothing OrElse Not (_FilenameSuffix.Equals(value))) Then
                _FilenameSuffix = value
                NotifyEditedPropertyChanged(NameOf(FilenameSuffix))
                NotifyPropertyChanged(NameOf(ExampleFilename))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Shows the naming pattern with its placeholders left unfilled. Example with the defaults on
    ''' Windows: "C:\Temp" gains a separator, giving "C:\Temp\Audio &lt;TITLE&gt; Export", and the
    ''' extension adds nothing.
    ''' </summary>
    Public ReadOnly Property ExampleFilename As String
        Get
            Dim examplePath As String = FilePath
            If (Not examplePath.EndsWith(Path.DirectorySeparatorChar)) Then
                examplePath &= Path.DirectorySeparatorChar
            End If
            examplePath &= FilenamePrefix & FilenameFormat & FilenameSuffix & GetExtension()
            Return examplePath
        End Get
    End Property

    Public Function GetFilename(ByVal newsItem As NewsItemBase) As String
        ' A Nothing item makes newsItem?.ItemType Nothing, which Equals treats as unequal, so both
        ' Nothing and a different item type return an empty string instead of throwing.
        If (Not ItemType.Equals(newsItem?.ItemType)) Then
            Return ""
        End If
        Dim fnpart As String = GetFilenamePart(newsItem)
        Dim extn As String = GetExtension()
        ' Example: FilenameFormat "<REFERENCE> <TITLE>" with Reference 42 and Title "Weather"
        ' gives "Audio 42 Weather Export".
        Return FilenamePrefix & fnpart & FilenameSuffix & extn
    End Function

    Private Function GetExtension() As String
        Dim extn As String = ""
        ' Every item type falls to Case Else, so the extension is always empty.
        Select Case ItemType
            Case Else
                extn = ""
        End Select
        Return extn
    End Function

    Public Function GetFilenamePart(ByVal newsItem As NewsItemBase) As String
        If (Not ItemType.Equals(newsItem?.ItemType)) Then
            Return ""
        End If
        ' Placeholders are matched case-sensitively; <ITEMTITLE> and <TITLE> both take the title,
        ' text outside placeholders is kept as written, and prefix and suffix are not added here.
        Dim fnpart As String = FilenameFormat
        With newsItem
            Select Case .ItemType
                Case Else
                    fnpart = Replace(fnpart, "<REFERENCE>", CStr(.Reference))
                    fnpart = Replace(fnpart, "<ITEMTITLE>", .Title)
                    fnpart = Replace(fnpart, "<TITLE>", .Title)
            End Select
        End With
        Return fnpart
    End Function

    ''' <summary>The specific settings for this Send To Location</summary>
    ''' <remarks>this is created by the class itself.
    ''' The class will determine what settings it requires</remarks>
    Private _Settings As SendToSettingsBase
    Public Property Settings As SendToSettingsBase
        Get
            Return _Settings
        End Get
        Set(value As SendToSettingsBase)
            ' Assigning Settings raises PropertyChanged but does not mark the location edited.
            If (_Settings Is Nothing OrElse Not (_Settings.Equals(value))) Then
                _Settings = value
                NotifyPropertyChanged(NameOf(Settings))
            End If
        End Set
    End Property

    Public Overrides Function ToString() As String
        ' Produces the pattern Description (item type - file type)->'FilePath', with the two enums
        ' shown through EnumDescription.
        Return String.Format("{0} ({1} - {2})->'{3}'",
                             Description,
                             EnumDescription(ItemType),
                             EnumDescription(FileType),
                             FilePath)
    End Function

End Class

''' <summary>
''' Parameters for one export run; each setter raises PropertyChanged when its value changes.
''' </summary>
Public Class SendToParams
    Implements INotifyPropertyChanged

    Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub


    ''' <summary>Category reference to send items from.</summary>
    Private _CategoryReference As Integer
    Public Property CategoryReference As Integer
        Get
            Return _CategoryReference
        End Get
        Set(value As Integer)
            If Not (_CategoryReference.Equals(value)) Then
                _CategoryReference = value
                NotifyPropertyChanged(NameOf(CategoryReference))
            End If
        End Set
    End Property

    ''' <summary>Export should commence with this date.</summary>
    Private _StartDateUtc As Date?
    Public Property StartDateUtc As Date?
        Get
            Return _StartDateUtc
        End Get
        Set(value As Date?)
            ' While the field is Nothing, any assignment raises, even Nothing again. Otherwise the
            ' dates are compared by ticks only, so a Local and a Utc value with the same ticks
            ' count as equal.
            If (_StartDateUtc Is Nothing OrElse Not _StartDateUtc.Equals(value)) Then
                _StartDateUtc = value
                NotifyPropertyChanged(NameOf(StartDateUtc))
            End If
        End Set
    End Property

    ''' <summary>Export should close with this date.</summary>
    Private _EndDateUtc As Date?
    Public Property EndDateUtc As Date?
        Get
            Return _EndDateUtc
        End Get
        Set(value As Date?)
            ' Follows the same change rule as StartDateUtc.
            If (_EndDateUtc Is Nothing OrElse Not _EndDateUtc.Equals(value)) Then
                _EndDateUtc = value
                NotifyPropertyChanged(NameOf(EndDateUtc))
            End If
        End Set
    End Property

End Class

End Namespace
