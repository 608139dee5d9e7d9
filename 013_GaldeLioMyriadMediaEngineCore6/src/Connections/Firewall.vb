' Grants network access for the local HTTP and service ports by running netsh.
' SetupFirewallOptions first checks the base URL. It then creates an HTTP URL reservation for the
' group named by ___BRGeneral.GetEveryoneSecurityGroupName and adds one inbound TCP allow rule per
' port, waiting for each netsh process to exit before starting the next. The yes/no prompt method
' only asks the user and runs nothing. DisplayHttpServiceInformation is the manual route: it
' writes the equivalent commands to a temporary text file for the user to run elevated.
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Text
Imports System.Threading
Imports System.Diagnostics
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.MyriadMediaEngineCore6.My.Resources

Namespace Connections
    Public Class Firewall

#Region "Firewall Fault Setup Methods"
        ''' <summary>
        ''' Page that DisplayHttpServiceInformation opens in the default browser before listing the
        ''' commands.
        ''' </summary>
        Public Const INFOURL_HTTPSERVICE As String = "http://info.example/MV5PHTTP"

        ''' <summary>
        ''' Silently attempt to create URL Reservation plus open firewall
        ''' </summary>
        ''' <remarks>Needs to be run as elevated process to open firewall</remarks>
        Public Shared Function SetupFirewallOptions(baseUrl As String, servicePorts As List(Of Integer), silentMode As Boolean) As Boolean
            ___BRDebug.EnterMethod2(DebugMode.Verbose, "", "SetupFirewallOptions", "D:\Developer\Repos\MyriadPlayout6\MyriadMediaEngineCore6\Connections\Firewall.vb", 10)
            ' Returns True only when the reservation step and every port's rule step complete
            ' without an exception. Any exception is reported through ___BRDebug.ReportError with
            ' silentMode and turned into False rather than rethrown.
            Try
                Dim everyoneGroupNameString As String = ___BRGeneral.GetEveryoneSecurityGroupName

                ' The URL is spliced unquoted into the netsh argument string, so a space or double
                ' quote would split it or close the quoted user name early. Such input is thrown
                ' as ArgumentException and caught below, giving False. A Nothing URL passes this
                ' check.
                If baseUrl IsNot Nothing AndAlso baseUrl.Any(Function(ch) Char.IsWhiteSpace(ch) OrElse ch = """"c) Then
                    Throw New ArgumentException("Invalid URL", NameOf(baseUrl))
                End If

                'Create URL Reservation
                Dim processInfo As New ProcessStartInfo("netsh.exe", String.Format("http add urlacl url={0} user=""{1}""", baseUrl, everyoneGroupNameString))
                ' The runas verb asks Windows to start netsh elevated, since the reservation and
                ' the firewall rules need administrator rights.
                processInfo.Verb = "runas"
                Using netshProcess As Process = Process.Start(processInfo)
                    ' Polls every 100 ms until netsh exits, so the reservation is in place before
                    ' any rule is added. The Using block releases the process handle afterwards.
                    Do While Not netshProcess.HasExited
                        Thread.Sleep(100)
                    Loop
                End Using

                If servicePorts IsNot Nothing Then
                    For Each servicePort In servicePorts
                        Try
                            Dim sDisplayText As String = "Myriad connection"
                            ' The rule name depends on the port: 9180 and 9181 get their own
                            ' names, and any other port, e.g. 8080, keeps the generic name.
                            Select Case servicePort
                                Case 9180
                                    sDisplayText = "Myriad HTTP Connection"
                                Case 9181
                                    sDisplayText = "Myriad GRPC Connection (Media Engine Host)"
                            End Select

                            'Open firewall
                            Dim parameter As String = $"advfirewall firewall add rule name=""{sDisplayText}"" dir=in action=allow protocol=TCP localport={servicePort.ToInvariantString}"
                            ' Adds an inbound allow rule for this single TCP port under the chosen
                            ' name, again elevated and waited on.
                            Dim processInfo2 As New ProcessStartInfo("netsh.exe", parameter)
                            processInfo2.Verb = "runas"
                            Using netshProcess As Process = Process.Start(processInfo2)
                                Do While Not netshProcess.HasExited
                                    Thread.Sleep(100)
                                Loop
                            End Using

                        Catch ex As Exception
                            ' A failure on one port ends the whole call here with False, so ports
                            ' later in the list get no rule.
                            ___BRDebug.ReportError(String.Format(InternetResources.OpeningPortErrorText, servicePort), ex, silentMode, False)
                            ___BRDebug.ExitMethod2(DebugMode.Verbose, "failed to open FW port", "SetupFirewallOptions", "D:\Developer\Repos\MyriadPlayout6\MyriadMediaEngineCore6\Connections\Firewall.vb", 50)
                            Return False
                        End Try
                    Next
                End If

                ___BRDebug.ExitMethod2(DebugMode.Verbose, "", "SetupFirewallOptions", "D:\Developer\Repos\MyriadPlayout6\MyriadMediaEngineCore6\Connections\Firewall.vb", 56)
                Return True

            Catch ex As Exception
                ' Reached for an invalid URL or a failure starting or waiting on the reservation
                ' process; in that case no port rule has been attempted.
                ___BRDebug.ReportError(InternetResources.RequestWindowsToAllowHTTPRequestsErrorText, ex, silentMode, False)
                ___BRDebug.ExitMethod2(DebugMode.Verbose, "retry Failed", "SetupFirewallOptions", "D:\Developer\Repos\MyriadPlayout6\MyriadMediaEngineCore6\Connections\Firewall.vb", 63)
                Return False
            End Try
        End Function

        Public Shared Function PromptForFirewallFix(baseUrl As String, everyoneGroupNameString As String) As Boolean
            ' Returns True when the user picks Yes, and False for No or for closing the box. The
            ' message is formatted with the URL and group name as arguments 0 and 1.
            Return MessageBox.Show(
                String.Format(InternetResources.ThereWasProblemStartingHttpListenerWouldYouLikeThisApplicationToRunCorrectWindowsCommandsToAllowThisFeatureQuestionText,
                               baseUrl, everyoneGroupNameString), ___BRGeneral.GetApplicationTitle,
                               MessageBoxButton.YesNo,
                               MessageBoxImage.Question) = MessageBoxResult.Yes
        End Function

        Public Shared Sub DisplayHttpServiceInformation(httpPort As Integer)
            'open browser with info page
            Try
                ' A failure to open the page is ignored, so the command listing below is still
                ' produced.
                Process.Start(INFOURL_HTTPSERVICE)
            Catch ex As Exception

            End Try

            'Present commands to open AND Write a text file to the windows %TEMP% directory
            Dim everyoneGroupNameString As String = ___BRGeneral.GetEveryoneSecurityGroupName

            Dim sbHttpCommand As New StringBuilder(GeneralResources.SomeOfTheCommandsYouMayNeedToRunElevatedAreListedBelowText)
            sbHttpCommand.AppendLine()
            sbHttpCommand.AppendLine(GeneralResources.RestartApplicationForChangesToServiceHostText)
            sbHttpCommand.AppendLine()
            ' The + wildcard reserves the port for any host name, whereas SetupFirewallOptions
            ' reserves whatever base URL it is given.
            sbHttpCommand.AppendLine($"netsh http add urlacl url=http://+:{httpPort.ToInvariantString}/ user=""{everyoneGroupNameString}""")
            sbHttpCommand.AppendLine()
            ' Rules under two other names on the same port are deleted before the current rule is
            ' added. Following the listing therefore leaves only the current-named rule among
            ' these three names.
            sbHttpCommand.AppendLine($"netsh advfirewall firewall delete rule name=""Myriad Playout v5 HTTP Connection"" dir=in protocol=TCP localport={httpPort.ToInvariantString}")
            sbHttpCommand.AppendLine($"netsh advfirewall firewall delete rule name=""Myriad Playout HTTP Connection"" dir=in protocol=TCP localport={httpPort.ToInvariantString}")
            sbHttpCommand.AppendLine($"netsh advfirewall firewall add rule name=""Myriad HTTP Connection"" dir=in action=allow protocol=TCP localport={httpPort.ToInvariantString}")

            ' The commands go into a .txt file so the shell can open it in the user's default text
            ' viewer.
            Dim tempTxtFilename As String = ___BRGeneral.GetTempFilename("txt")

            Try
                File.WriteAllText(tempTxtFilename, sbHttpCommand.ToString)
                Try
                    ' An error opening the file is suppressed; the written file stays on disk.
                    Process.Start(tempTxtFilename)
                Catch ex As Exception
                    'suppress
                End Try

            Catch ex As Exception
                ' If the file cannot be written, the same text is shown in a message box instead.
                MessageBox.Show(sbHttpCommand.ToString, ___BRGeneral.GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Information)
            End Try
        End Sub

#End Region

    End Class

End Namespace
