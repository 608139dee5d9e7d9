' Names the license kinds, with Description text for display. None is 0, so an uninitialised value
' reads as "No License".
Imports GaldeLio.MyriadDatabaseCore6
Imports System.ComponentModel

Namespace Global.GaldeLio.Licensing6
Public Enum LicenseTypeEnum
    <Description("No License")>
    None = 0
    <Description("Evaluation License")>
    EvaluationLicense = 1
    <Description("Local License")>
    LocalLicense = 2
    <Description("Site License")>
    SiteLicense = 3
End Enum
End Namespace
