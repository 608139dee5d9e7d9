' Exposes two shared Prism commands that open a URL through the shell, plus a WPF value converter
' that negates integers. The help command first records an "OpenHelpUrl" metrics event through the
' ObjectWatcher of a private shared instance, which is built during type initialisation. It then
' launches the link. Both launchers return at once on blank input and swallow every exception, so
' callers never see a failure.
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.Common6.Metrics
Imports Prism.Commands

Namespace Global.GaldeLio
    Public Class Helpers
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Instantiates and supports a ObjectWatcher for the Shared instance.
        ''' </summary>
        ''' <param name="isSharedInstance">Must be set to True by the shared instance. Otherwise it will be instantiated as a regular instance.</param>
        Public Sub New(ByVal isSharedInstance As Boolean)
            If isSharedInstance Then
                ' Only this constructor path creates the watcher; objects made with New() or
                ' New(False) keep SharedMetrics as Nothing.
                SharedMetrics = New GaldeLio.Common6.Metrics.ObjectWatcher(Me, False, False)
            End If
        End Sub
        Friend SharedMetrics As ObjectWatcher

        ''' <summary>
        ''' Created with True so that ExecuteOpenHelpUrl has a watcher to track through.
        ''' </summary>
        Private Shared ReadOnly SharedInstance As New Helpers(True)

        Public Shared Property OpenUrlCommand As New DelegateCommand(Of String)(AddressOf ExecuteOpenUrl)
        Public Shared Sub ExecuteOpenUrl(ByVal url As String)
            If String.IsNullOrWhiteSpace(url) Then
                Return
            End If

            Try
                ' UseShellExecute True hands the URL to the OS default handler; without it, .NET
                ' Core tries to run the URL as an executable and throws.
                System.Diagnostics.Process.Start(New System.Diagnostics.ProcessStartInfo(url) With {.UseShellExecute = True})
            Catch ex As Exception
            End Try
        End Sub

        Public Shared Property OpenHelpUrlCommand As New DelegateCommand(Of String)(AddressOf ExecuteOpenHelpUrl)

        Public Shared Sub ExecuteOpenHelpUrl(ByVal HelpUrl As String)
            If String.IsNullOrWhiteSpace(HelpUrl) Then
                Return
            End If

            Try
                ' Tracking sits in its own Try so that a metrics failure cannot stop the link from
                ' opening below.
                SharedInstance.SharedMetrics.TrackEvent("OpenHelpUrl", GetPropertiesFromPairsArray("url", HelpUrl), Nothing)
            Catch ex As Exception
            End Try

            Try
                System.Diagnostics.Process.Start(New System.Diagnostics.ProcessStartInfo(HelpUrl) With {.UseShellExecute = True})
            Catch ex As Exception
            End Try
        End Sub
    End Class

    Public Class NegateIntegerConverter
        Implements System.Windows.Data.IValueConverter

        Function Convert(value As Object, targetType As Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.Convert
            Try
                ' With VB's default overflow checks, 7 becomes -7, while a non-numeric string or
                ' Integer.MinValue throws and yields 0.
                Return 0 - CInt(value)
            Catch ex As Exception
                Return 0
            End Try
        End Function

        Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As System.Globalization.CultureInfo) As Object Implements System.Windows.Data.IValueConverter.ConvertBack
            Try
                ' Negation is its own inverse, so the same formula converts back and a bound value
                ' round-trips.
                Return 0 - CInt(value)
            Catch ex As Exception
                Return 0
            End Try
        End Function
    End Class
End Namespace
