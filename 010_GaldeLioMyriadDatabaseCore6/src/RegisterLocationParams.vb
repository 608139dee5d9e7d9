''' <summary>
''' Gathers the machine name, software type, app version, default location name and legacy profile
''' name for registering a location, all set by the constructor. OverrideIPAddresses stays Nothing
''' until a caller assigns it.
''' </summary>
Public Class RegisterLocationParams
    Public Property MachineName As String
    Public Property SoftwareType As LocationInfo.SoftwareTypeEnum
    Public Property AppVersionString As String
    Public Property DefaultLocationName As String
    Public Property LegacyProfileName As String
    Public Property OverrideIPAddresses As List(Of String)

    Public Sub New(machineName As String, softwareType As LocationInfo.SoftwareTypeEnum, appVersionString As String, defaultLocationName As String, legacyProfileName As String)
        Me.MachineName = machineName
        Me.SoftwareType = softwareType
        Me.AppVersionString = appVersionString
        Me.DefaultLocationName = defaultLocationName
        Me.LegacyProfileName = legacyProfileName
    End Sub
End Class
