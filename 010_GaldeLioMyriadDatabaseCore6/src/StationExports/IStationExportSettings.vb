' Describes the settings contract for one station export, whose configuration travels as a
' settings string. It also declares the bit flags for the features an export type offers.
Imports GaldeLio.Common6
Imports Newtonsoft.Json
Namespace StationExports
Public Interface IStationExportSettings
    Property Reference As Integer
    Property StationId As Integer

    <JsonConverter(GetType(EnumNameJsonConverter))>
    ReadOnly Property ExportType As StationExportTypeEnum
    Function GetSettingsString() As String
    ''' <summary>
    ''' Returns a BooleanResult rather than throwing, so callers check its outcome after parsing.
    ''' </summary>
    Function SetFromSettingsString(settings As String) As BooleanResult
    Function GetSettingsErrors() As String

    <JsonConverter(GetType(EnumNameJsonConverter))>
    ReadOnly Property SupportedFeatures As StationExportSupportedFeaturesFlags
    ReadOnly Property ImageKey As String
    Property Description As String
    ReadOnly Property Summary As String
    Property IsEnabled As Boolean
    Property LogFilesLocation As LogFilesLocation

    ReadOnly Property HelpUrl As String
End Interface

''' <summary>
''' Bits 8, 9 and 12 give 256, 512 and 4096, so direct connection plus UTC combine to 4352.
''' </summary>
<Flags>
Public Enum StationExportSupportedFeaturesFlags
    None = 0
    LogExportDirectConnection = 1 << 8
    LogExportFileLocations = 1 << 9
    LogExportSupportsUtc = 1 << 12
    ''' <summary>
    ''' Both aliases equal 512, so any value with that bit set tests true under all three names.
    ''' </summary>
    CanUseFolderAsLogDestination = LogExportFileLocations
    HasLogExportFileLocations = LogExportFileLocations
End Enum
End Namespace
