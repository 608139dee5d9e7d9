' Keeps part of the station settings, which are serialised through DataContract and raise
' PropertyChanged for bound views. The one working pair of members records and reads back when the
' settings were last summarised. SetLastSettingsSummarisedDate writes the current UTC time as text
' under a settings key through Item. LastSettingsSummarisedUtc parses that same key back into a
' UTC Date. Both members must use the same key name for the reader to see the write.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Globalization
Imports System.IO
Imports System.Runtime.Serialization
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Common6.Stuff
Imports GaldeLio.IlmClient
Imports GaldeLio.Licensing6
Imports GaldeLio.MyriadDatabaseCore6.Entity
Imports GaldeLio.MyriadDatabaseCore6.O365
Imports GaldeLio.MyriadDatabaseCore6.Rest
Imports GaldeLio.MyriadDatabaseCore6.Stations.Settings
Imports GaldeLio.MyriadDatabaseCore6.Stations.Settings.Connections
Imports GaldeLio.MyriadDatabaseCore6.Stations.Settings.Connections.Rest
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadPublicData.Core.Enums
Imports Microsoft.Graph.Models
Imports Microsoft.Kiota.Abstractions
Imports Microsoft.Kiota.Abstractions.Serialization
Imports Microsoft.Kiota.Http.HttpClientLibrary
Imports Microsoft.SqlServer.Management.Smo
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json.Serialization
Imports Telerik.Windows

<DataContract>
Partial Public Class StationSettings
    Implements INotifyPropertyChanged

#Region "Constants"
    Public Const MAX_OCP_PORT_NUMBER As Integer = 20
#End Region

#Region "Property Doodahs"
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Raises PropertyChanged with the given name, so callers must pass the exact property name for
    ''' listeners to refresh the right value.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

#End Region

#Region "Properties"

    Private Shared _MaxOcpPortNumber As Integer = 20

    Public ReadOnly Property LastSettingsSummarisedUtc() As Date
        Get
            Dim dtString = Item("LastSettingsSummarisedUtc", Nothing)
            ' A missing or blank stored value returns the default Date, which is Date.MinValue,
            ' rather than raising an error.
            If String.IsNullOrWhiteSpace(dtString) Then
                Return Nothing
            End If
            Dim dt As Date
            ' RoundtripKind keeps the kind recorded in the text, so a value written by
            ' SetLastSettingsSummarisedDate, ending in Z, comes back as UTC. SpecifyKind then
            ' labels the result as UTC in every case. Text that fails to parse also returns the
            ' default Date.
            If Date.TryParse(dtString, CultureInfo.CurrentCulture, DateTimeStyles.RoundtripKind, dt) Then
                Return Date.SpecifyKind(dt, DateTimeKind.Utc)
            Else
                Return Nothing
            End If
        End Get
    End Property
#End Region


#Region "QAE"

#End Region

#Region "Auto Trim"

#End Region

#Region "Myriad Item Types"
    Private _MyriadItemTypeDetails As ObservableCollection(Of MyriadItemTypeDetailsClass)

#End Region

#Region "Log Display"

#End Region

#Region "Log Editing"

#End Region

#Region "Connections"

#End Region

#Region "Split"

#End Region

#Region "Now Playing"

#End Region

#Region "GaldeLio"

#End Region

#Region "Log Import Settings"

#End Region

#Region "Log File Locations"
    Private _MainLogs As LogFilesLocation
    Private _AdvertLogs As LogFilesLocation

#End Region

#Region "Segue Editor"

#End Region

#Region "AI Voice Linkage"

#End Region

#Region "Auto Hook"

#End Region

#Region "Scheduling"

#End Region

#Region "Library"

#End Region

#Region "Internet Services"

#End Region

#Region "Weather"

#End Region

#Region "Traffic"

#End Region

#Region "SmartInfo"

#End Region

#Region "Station Ids"
    Private _StationId As Integer
    Private _SettingsStationId As Integer

#End Region

#Region "Core Myriad Database"
    Private _MyriadDatabase As MyriadDatabase
#End Region

#Region "Social Networks"

    Private _FacebookToken As String
    Private _FacebookPageId As String
#End Region


#Region "Core Functions"
    Public Sub SetLastSettingsSummarisedDate()
        ' The "o" round-trip format keeps full precision and the UTC marker, which lets the getter
        ' parse the value back without loss.
        Item("LastSettingsSummarisedUtc", Nothing) = DateTime.UtcNow.ToString("o")
    End Sub
#End Region
End Class
