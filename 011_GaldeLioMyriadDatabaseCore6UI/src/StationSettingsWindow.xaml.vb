#Region "Using directives"

Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.Localisation
Imports GaldeLio.MyriadCore6.Reporting
Imports GaldeLio.MyriadDatabaseCore6.UI.CustomMessageBoxer

Imports Prism.Events
Imports System.Net.Http
Imports System.Windows

#End Region

Partial Friend Class StationSettingsWindow
    Inherits Window

#Region "Dependent functions"

    Private Async Sub UpdateGaldeLioStationNameAsync()
        Dim resultObj = Await BroadcastDotRadio.ReadStationInformationAsync(_BRAPIKey)
        ' A missing result yields an empty name, as & treats Nothing as empty; only a Nothing
        ' Webroot omits the brackets.
        BRStationName = resultObj?.Result?.StationName & If(resultObj?.Result?.Webroot IsNot Nothing, String.Format(" ( {0} )", resultObj.Result.Webroot), "")
        ' Nothing when no result came back.
        BRStationLogoURL = resultObj?.Result?.LogoURL
    End Sub

#End Region

End Class
