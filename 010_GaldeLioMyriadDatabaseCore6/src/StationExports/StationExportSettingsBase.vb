' The base of every station export's settings: what IStationExportSettings describes, with the
' export type, features, settings string and errors given by each export.
Imports System.ComponentModel
Imports GaldeLio.Common6

Namespace StationExports

    Public MustInherit Class StationExportSettingsBase
        Implements IStationExportSettings, INotifyPropertyChanged

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Protected Friend Sub NotifyPropertyChanged(propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub

        Public Property Reference As Integer Implements IStationExportSettings.Reference
        Public Property StationId As Integer Implements IStationExportSettings.StationId
        Public Property Description As String Implements IStationExportSettings.Description
        Public Property IsEnabled As Boolean = True Implements IStationExportSettings.IsEnabled
        Public Property LogFilesLocation As LogFilesLocation Implements IStationExportSettings.LogFilesLocation

        Public MustOverride ReadOnly Property ExportType As StationExportTypeEnum Implements IStationExportSettings.ExportType
        Public MustOverride ReadOnly Property SupportedFeatures As StationExportSupportedFeaturesFlags Implements IStationExportSettings.SupportedFeatures
        Public MustOverride ReadOnly Property Summary As String Implements IStationExportSettings.Summary

        Public Overridable ReadOnly Property ImageKey As String Implements IStationExportSettings.ImageKey
            Get
                Return "Log256Image"
            End Get
        End Property

        Public Overridable ReadOnly Property HelpUrl As String Implements IStationExportSettings.HelpUrl
            Get
                Return Nothing
            End Get
        End Property

        Public MustOverride Function GetSettingsString() As String Implements IStationExportSettings.GetSettingsString
        Public MustOverride Function SetFromSettingsString(settings As String) As BooleanResult Implements IStationExportSettings.SetFromSettingsString
        Public MustOverride Function GetSettingsErrors() As String Implements IStationExportSettings.GetSettingsErrors

        Public Overrides Function ToString() As String
            Return If(Description, ExportType.EnumName)
        End Function

    End Class

End Namespace
