Imports System.Windows
Imports System.Windows.Data
Imports GaldeLio.Common6.UI
Imports GaldeLio.Directory6
Imports Telerik.Windows.Controls

Namespace Reports
    ''' <summary>
    ''' Static helpers that configure a ReportWindow for each user report, set its owner and
    ''' position, and show it modally or modelessly.
    ''' </summary>
    Public Class Users

        ''' <summary>
        ''' Returns Nothing when directoryDatabase is Nothing. One row per contact with a login name.
        ''' </summary>
        Public Shared Function RunUsersSummaryReport(parentElement As FrameworkElement,
                                                     directoryDatabase As DirectoryDatabase,
                                                     showAsDialog As Boolean) As ReportWindow
            If directoryDatabase Is Nothing Then Return Nothing

            Dim report As New GaldeLio.MyriadDatabaseCore6.Reports.Users.UsersSummaryReport With {.DirectoryDatabase = directoryDatabase}

            Dim winReportWindow As New ReportWindow(report)
            With winReportWindow
                .IsPrintable = False

                ' The binding paths are the property names of UserSummaryReportItem.
                .ResultsGrid.Columns.Clear()
                .ResultsRadGrid.Columns.Clear()
                .ResultsRadGrid.Columns.Add(New GridViewDataColumn() With {.Header = My.Resources.GeneralResources.LoginNameText, .DataMemberBinding = New Binding("LoginName"), .Width = New GridViewLength(120)})
                .ResultsRadGrid.Columns.Add(New GridViewDataColumn() With {.Header = My.Resources.GeneralResources.FullNameText, .DataMemberBinding = New Binding("FullName"), .Width = New GridViewLength(1, GridViewLengthUnitType.Star)})
                .ResultsRadGrid.Columns.Add(New GridViewDataColumn() With {.Header = My.Resources.GeneralResources.CategoryText, .DataMemberBinding = New Binding("CategoryDescription"), .Width = New GridViewLength(120)})
                .ResultsRadGrid.Columns.Add(New GridViewDataColumn() With {.Header = Directory6.My.Resources.DirectoryStringResources.SecurityGroupText, .DataMemberBinding = New Binding("SecurityGroupDescription"), .Width = New GridViewLength(120)})
                .ResultsRadGrid.Columns.Add(New GridViewDataColumn() With {.Header = My.Resources.GeneralResources.LastLoginText, .DataMemberBinding = New Binding("LastLoginDateUtc") With {.Converter = New UtcToNiceLocalDateTimeConverter}, .Width = New GridViewLength(130)})
                .ResultsRadGrid.Columns.Add(New GridViewDataColumn() With {.Header = MyriadDatabaseCore6.My.Resources.DatabaseResources.StartIdText, .DataMemberBinding = New Binding("PersonalMediaStartId"), .Width = New GridViewLength(70)})
                .ResultsRadGrid.Columns.Add(New GridViewDataColumn() With {.Header = MyriadDatabaseCore6.My.Resources.DatabaseResources.EndIdText, .DataMemberBinding = New Binding("PersonalMediaEndId"), .Width = New GridViewLength(70)})
                .ResultsRadGrid.Columns.Add(New GridViewDataColumn() With {.Header = My.Resources.GeneralResources.LocalLoginStatusText, .DataMemberBinding = New Binding("LocalLoginStatus"), .Width = New GridViewLength(1, GridViewLengthUnitType.Star)})
                .ResultsRadGrid.Columns.Add(New GridViewDataColumn() With {.Header = MyriadDatabaseCore6.My.Resources.DatabaseResources.RemoteLoginStatusText, .DataMemberBinding = New Binding("RemoteLoginStatus"), .Width = New GridViewLength(1, GridViewLengthUnitType.Star)})
                .ResultsRadGrid.Columns.Add(New GridViewDataColumn() With {.Header = Directory6.My.Resources.DirectoryStringResources.EnableOTPMFAColonText.TrimEnd(":"c), .DataMemberBinding = New Binding("OTPStatus"), .Width = New GridViewLength(80)})

                Dim parentWindow = TryCast(parentElement, Window)
                If parentWindow Is Nothing AndAlso parentElement IsNot Nothing Then
                    parentWindow = Window.GetWindow(parentElement)
                End If
                If parentWindow IsNot Nothing Then
                    .Owner = parentWindow
                End If

                HelperWpf.CenterOverElement(winReportWindow, parentElement)

                If showAsDialog Then
                    .ShowDialog()
                Else
                    .Show()
                End If
            End With

            Return winReportWindow
        End Function

    End Class
End Namespace
