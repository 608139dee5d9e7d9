' Email notification channel that sends one HTML message per recipient over SMTP with MailKit.
' SendSimpleNotificationAsync checks the enabled flag, the params and the destinations, then
' builds the sender mailbox from the settings. It keeps only destinations that look like
' addresses. Each recipient then gets its own message and its own SMTP connection on a separate
' task, and all tasks are awaited together. Outcomes go into the result bags, and exceptions
' become FailedToSend entries through ReportError instead of being thrown. The Settings setter
' raises change notifications for both Settings and SettingsBase.
Imports GaldeLio.Common6.Email
Imports MailKit.Net.Smtp
Imports MailKit.Security
Imports MimeKit

Namespace Notifications
Public Class EmailChannel
    Inherits ChannelBase

#Region "Properties"
    ''' <summary>
    ''' Fixed at Email and never reassigned.
    ''' </summary>
    Private _ChannelType As ChannelTypeEnum = ChannelTypeEnum.Email
    Public Overrides ReadOnly Property ChannelType As ChannelTypeEnum
        Get
            Return Me._ChannelType
        End Get
    End Property
    Private _Settings As New EmailChannelSettings
    Public Property Settings As EmailChannelSettings
        Get
            ' If Nothing was assigned, a default settings object is created here, so reads through
            ' Settings never return Nothing.
            If Me._Settings Is Nothing Then Me._Settings = New EmailChannelSettings
            Return Me._Settings
        End Get
        Set(value As EmailChannelSettings)
            ' Both property names are raised because SettingsBase exposes the same backing field.
            If Me._Settings Is Nothing OrElse Not Me._Settings.Equals(value) Then
                Me._Settings = value
                NotifyPropertyChanged(NameOf(Me.Settings))
                NotifyPropertyChanged(NameOf(Me.SettingsBase))
            End If
        End Set
    End Property
    Public Overrides Property SettingsBase As ChannelSettingsBase
        Get
            Return Me._Settings
        End Get
        Set(value As ChannelSettingsBase)
            ' DirectCast throws InvalidCastException for another channel's settings type. The edit
            ' flag is set here because the Settings setter does not set it.
            Me.Settings = DirectCast(value, EmailChannelSettings)
            SetEdited(True)
        End Set
    End Property
#End Region

    Public Overrides Async Function SendSimpleNotificationAsync(params As NotificationParams, destinations As List(Of String)) As Task(Of ChannelBase.SendSimpleNotificationResult)

        'just a note: sending to multiple recipients generally is a group email which is still frowned upon in 2020
        Dim dbug As DebugMode = DebugMode.Trace
        DebugMethodEntry(dbug)
        ' A disabled channel or missing params returns Nothing rather than a result, while empty
        ' destinations return an empty result, so callers must handle both.
        If Not Me.IsEnabled Then
            DebugMethodExit("disabled")
            Return Nothing
        End If
        If params Is Nothing Then
            DebugMethodExit("No Params")
            Return Nothing
        End If

        Dim result As New SendSimpleNotificationResult(Me.ChannelType)

        If destinations Is Nothing OrElse destinations.Count = 0 Then
            DebugMethodExit("no destinations")
            Return result
        End If

        Try
            Dim sender = Me.Settings.EmailSender.GetMailAddress
            ' A Nothing address from the settings is reported as an invalid sender, and no sending
            ' is attempted.
            If sender Is Nothing Then
                result.FailedToSend.Add("The sender's email address was not valid.")
                Return result
            End If
            Dim emailSender As MailboxAddress = Nothing
            ' If the mailbox cannot be built, the error is recorded and emailSender stays Nothing
            ' while processing continues.
            Try
                emailSender = New MailboxAddress(sender.DisplayName, sender.Address)
            Catch ex As Exception
                result.FailedToSend.Add(ReportError($"preparing email '{params.Title}' to send to '{If(sender.DisplayName, "")}'", ex))
            End Try
            Dim emailRecipients As New List(Of MailboxAddress)
            ' IndexOf > 0 keeps an "@" only after the first character: "a@b" passes (index 1),
            ' while "@b" (index 0) and "abc" (-1) are dropped without any entry in either bag. The
            ' address also serves as the display name.
            For Each destination In destinations.Where(Function(d) d.IndexOf("@", StringComparison.InvariantCultureIgnoreCase) > 0)
                Try
                    emailRecipients.Add(New MailboxAddress(destination, destination))
                Catch ex As Exception
                    result.FailedToSend.Add(ReportError($"preparing email '{params.Title}' to '{destination}'", ex))
                End Try
            Next
            If emailRecipients.Any Then
                ' Each call builds a separate MimeMessage and SMTP client, so recipients don't see
                ' each other and one failure doesn't stop the rest.
                Dim sendEmail = Sub(recipient As MailboxAddress)
                                    Dim email As New MimeMessage
                                    Try
                                        With email
                                            .From.Add(emailSender)
                                            .To.Add(recipient)
                                            .Subject = If(params.Title, "")
                                            Dim builder As New TextPart(Text.TextFormat.Html)
                                            ' The replacements go CRLF to CR, then CR to LF, then
                                            ' LF to "</br>", so "a\r\nb\rc" becomes
                                            ' "a</br>b</br>c". Doing LF first would leave stray
                                            ' CRs.
                                            Dim htmlMessage = If(params.LongText, "").Replace(ControlChars.CrLf, vbCr).Replace(vbCr, vbLf).Replace(vbLf, "</br>")
                                            builder.SetText(System.Text.Encoding.Default, htmlMessage)
                                            .Body = builder
                                            Using client As New SmtpClient
                                                client.CheckCertificateRevocation = False
                                                Dim emailServer = Me.Settings.EmailServer
                                                ' SecureSocketOptions.Auto lets MailKit pick the TLS
                                                ' mode from the port; otherwise the boolean overload
                                                ' is called with False.
                                                If emailServer.UseSsl Then
                                                    client.Connect(emailServer.ServerAddress, emailServer.ServerPort, SecureSocketOptions.Auto)
                                                Else
                                                    client.Connect(emailServer.ServerAddress, emailServer.ServerPort, False)
                                                End If
                                                If emailServer.RequireLogin Then
                                                    client.Authenticate(emailServer.GetCredentials)
                                                End If
                                                client.Send(email)
                                                ' A recipient counts as sent only after Send returns
                                                ' without an exception.
                                                result.SuccessfullySent.Add(recipient.ToString)
                                            End Using
                                        End With
                                    Catch ex As Exception
                                        ' The failure entry names the subject and the To list; if
                                        ' the exception came before they were set, these may still
                                        ' be empty.
                                        result.FailedToSend.Add(ReportError($"sending email '{email.Subject}' to '{email.To}'", ex))

                                    End Try
                                End Sub
                ' The state argument passes each recipient to sendEmail. The lazy Select is
                ' enumerated by WhenAll, which starts every task. Because sendEmail catches its
                ' own exceptions, the tasks complete normally.
                Dim tasks = emailRecipients.Select(Function(re) Task.Factory.StartNew(sendEmail, re))
                Await Task.WhenAll(tasks)
            End If
            Return result
        Catch ex As Exception
            ' Any other exception, for example from reading settings, becomes a failure entry, and
            ' the partly filled result is still returned.
            Dim report = ReportError("preparing an email notification", ex)
            result.FailedToSend.Add(report)
            Return result
        Finally
            ' Runs on every exit from the Try, including the early return for an invalid sender.
            DebugMethodExit()
        End Try
    End Function
End Class
End Namespace
