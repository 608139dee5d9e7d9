Imports System.Windows

''' <summary>
''' The setup wizard's link to the metrics policy that its "send metrics" choice refers to.
''' </summary>
Partial Friend Class SetupWizard

    Private Const METRICS_POLICY_URL As String = "https://www.galdelio.com/metrics-policy"

    Private Sub MetricsPolicyHyperlink_Click(sender As Object, e As RoutedEventArgs) Handles MetricsPolicyHyperlink.Click
        Try
            Process.Start(METRICS_POLICY_URL)
        Catch ex As Exception
            ___BRDebug.ReportError($"opening the metrics policy '{METRICS_POLICY_URL}'", ex, False)
        End Try
    End Sub

End Class
