' Creates the settings object that matches a connection type and loads it from a stored settings
' string. An empty string leaves the new object's defaults in place, and a type without a settings
' class here yields Nothing.
Imports GaldeLio.MyriadCore6.Connections
Imports GaldeLio.MyriadCore6

Namespace Stations.Settings.Connections

    Public Class Factory
        Public Shared Function GetNewConnectionSettings(ByVal connectionType As ConnectionTypeEnum, ByVal settings As String) As SettingsBase

            Select Case connectionType

                Case ConnectionTypeEnum.eEncoder
                    Dim set1 As New EncoderSettings
                    ' In VB a Nothing string compares equal to "", so both Nothing and "" skip
                    ' loading. The Boolean result is not checked, so a string that fails to parse
                    ' still returns an object holding its defaults.
                    If settings > "" Then set1.SetFromSettingsString(settings)
                    Return set1

                Case ConnectionTypeEnum.eOcpDisplayUnit
                    Dim set1 As New OcpSettings
                    If settings > "" Then set1.SetFromSettingsString(settings)
                    Return set1

                Case ConnectionTypeEnum.eRemoteDatabase
                    Dim set1 As New RemoteDatabaseSettings
                    If settings > "" Then set1.SetFromSettingsString(settings)
                    Return set1

                ' Callers must handle Nothing for any connection type not listed above.
                Case Else
                    Return Nothing

            End Select

        End Function
    End Class

End Namespace
