' Returns a fixed export template: a weather XML element whose bracketed tokens, such as the
' download time and a daily loop with a count of 5 around a per-day template, come back
' unreplaced.
Namespace SmartInfo



    Public Class WeatherWatcher

        Public Shared Function GetExportFormat() As String
            Dim exportText As New System.Text.StringBuilder("")
            exportText.AppendLine("<weather lastUpdated=""[DOWNLOADED DATETIME]"">")
            exportText.AppendLine("<days>")
            exportText.AppendLine("[DAILY LOOP COUNT=5]")
            exportText.AppendLine("[TEMPLATE]")
            exportText.AppendLine("<day name=""[DAILY DAY]"">")
            ' The prediction token sits inside CDATA, so substituted text that contains markup
            ' characters keeps the XML valid.
            exportText.AppendLine("<![CDATA[[DAILY PREDICTION DAY]]]>")
            exportText.AppendLine("</day>")
            exportText.AppendLine("[/TEMPLATE]")
            exportText.AppendLine("[/DAILY LOOP]")
            exportText.AppendLine("</days>")
            exportText.AppendLine("</weather>")

            Return exportText.ToString
        End Function

    End Class
End Namespace
