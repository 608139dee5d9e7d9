' Nests the location helper choices inside the station settings window, each tagged with a display
' description.
Imports System.ComponentModel

Partial Friend Class StationSettingsWindow
    Inherits System.Windows.Window

    Friend Enum LocationHelpersEnum As Integer
        <Description("Auto-detect")>
        WindowsAutoDetect = 0
        <Description("UK Postcode lookup")>
        UKPostcodeLookup = 1
    End Enum

End Class
