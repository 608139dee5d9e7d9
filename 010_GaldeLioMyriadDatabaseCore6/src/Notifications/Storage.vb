Imports System.Data.SqlClient
Imports GaldeLio.Common6
Imports GaldeLio.Common6.DatabaseMethods
Imports Newtonsoft.Json

Namespace Notifications
    ''' <summary>
    ''' Keeps the notification channels (NotificationChannels: type, description, enabled, settings
    ''' as JSON) and the subscriptions to them (NotificationSubscriptions: type, reference, channel,
    ''' enabled, recipients joined with commas) in the database.
    ''' </summary>
    Public Class Storage

        Public Property MyriadDatabase As MyriadDatabase

        Public Sub New(database As MyriadDatabase)
            Me.MyriadDatabase = database
        End Sub

        ''' <summary>
        ''' All channels, or only the enabled (True) or disabled (False) ones. Nothing on failure.
        ''' </summary>
        Public Async Function ReadChannelsAsync(isEnabled As Boolean?, silentMode As Boolean) As Task(Of List(Of ChannelBase))
            Try
                Using connection As SqlConnection = Await MyriadDatabase.GetNewDbConnectionAsync()
                    Dim sql = "SELECT ChannelReference, ChannelType, Description, IsEnabled, Settings FROM NotificationChannels"
                    If isEnabled.HasValue Then sql &= " WHERE IsEnabled=@IsEnabled"
                    Using command As New SqlCommand(sql, connection)
                        If isEnabled.HasValue Then command.Parameters.AddWithValue("@IsEnabled", isEnabled.Value)
                        Dim result As New List(Of ChannelBase)
                        Using reader = Await ExecuteReaderRetryAsync(command, 5, 250)
                            While Await reader.ReadAsync()
                                Dim settings As String = SafeItem(reader, "Settings", "")
                                Dim channel As ChannelBase
                                Select Case CType(SafeItem(Of Integer)(reader, "ChannelType", 0), ChannelTypeEnum)
                                    Case ChannelTypeEnum.Email
                                        channel = New EmailChannel With {.Settings = If(JsonConvert.DeserializeObject(Of EmailChannelSettings)(settings), New EmailChannelSettings)}
                                    Case ChannelTypeEnum.Pushover
                                        channel = New PushoverChannel With {.Settings = If(JsonConvert.DeserializeObject(Of PushoverChannelSettings)(settings), New PushoverChannelSettings)}
                                    Case Else
                                        Continue While
                                End Select
                                channel.ChannelReference = SafeItem(Of Integer)(reader, "ChannelReference", 0)
                                channel.Description = SafeItem(reader, "Description", "")
                                channel.IsEnabled = SafeItem(Of Boolean)(reader, "IsEnabled", True)
                                channel.IsEdited = False
                                result.Add(channel)
                            End While
                        End Using
                        Return result
                    End Using
                End Using
            Catch ex As Exception
                ___BRDebug.ReportError(My.Resources.DatabaseResources.RefreshingNotificationCacheFromDatabaseText, ex, silentMode)
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Adds the channels without a reference and updates the others; with onlyEdited, channels
        ''' not marked IsEdited are left as stored.
        ''' </summary>
        Public Async Function WriteChannelsAsync(channels As IEnumerable(Of ChannelBase), onlyEdited As Boolean, silentMode As Boolean) As Task(Of Boolean)
            If channels Is Nothing Then Return True
            Try
                Using connection As SqlConnection = Await MyriadDatabase.GetNewDbConnectionAsync()
                    For Each channel In channels.Where(Function(c) c IsNot Nothing AndAlso (Not onlyEdited OrElse c.IsEdited))
                        Dim sql = If(channel.ChannelReference > 0,
                            "UPDATE NotificationChannels SET ChannelType=@ChannelType, Description=@Description, IsEnabled=@IsEnabled, Settings=@Settings WHERE ChannelReference=@ChannelReference",
                            "INSERT INTO NotificationChannels (ChannelType, Description, IsEnabled, Settings) VALUES (@ChannelType, @Description, @IsEnabled, @Settings); SELECT CAST(SCOPE_IDENTITY() AS INT)")
                        Using command As New SqlCommand(sql, connection)
                            With command.Parameters
                                .AddWithValue("@ChannelReference", channel.ChannelReference)
                                .AddWithValue("@ChannelType", CInt(channel.ChannelType))
                                .AddWithValue("@Description", If(channel.Description, ""))
                                .AddWithValue("@IsEnabled", channel.IsEnabled)
                                .AddWithValue("@Settings", JsonConvert.SerializeObject(channel.SettingsBase))
                            End With
                            If channel.ChannelReference > 0 Then
                                Await ExecuteNonQueryRetryAsync(command, 5, 250)
                            Else
                                channel.ChannelReference = CInt(Await command.ExecuteScalarAsync())
                            End If
                            channel.IsEdited = False
                        End Using
                    Next
                End Using
                Return True
            Catch ex As Exception
                ___BRDebug.ReportError(My.Resources.DatabaseResources.RefreshingNotificationCacheFromDatabaseText, ex, silentMode)
                Return False
            End Try
        End Function

        Public Async Function ReadAllSubscriptionsAsync() As Task(Of ObjectResult(Of List(Of Subscription)))
            Try
                Using connection As SqlConnection = Await MyriadDatabase.GetNewDbConnectionAsync()
                    Using command As New SqlCommand("SELECT SubscriptionReference, NotificationType, NotificationReference, ChannelReference, IsEnabled, Recipients FROM NotificationSubscriptions", connection)
                        Dim result As New List(Of Subscription)
                        Using reader = Await ExecuteReaderRetryAsync(command, 5, 250)
                            While Await reader.ReadAsync()
                                Dim channelReference As Integer = SafeItem(Of Integer)(reader, "ChannelReference", 0)
                                Dim recipients As String = SafeItem(reader, "Recipients", "")
                                result.Add(New Subscription With {
                                    .SubscriptionReference = SafeItem(Of Integer)(reader, "SubscriptionReference", 0),
                                    .NotificationType = CType(SafeItem(Of Integer)(reader, "NotificationType", 0), NotificationTypeEnum),
                                    .NotificationReference = SafeItem(reader, "NotificationReference", CType(Nothing, String)),
                                    .ChannelReference = If(channelReference > 0, channelReference, CType(Nothing, Integer?)),
                                    .IsEnabled = SafeItem(Of Boolean)(reader, "IsEnabled", True),
                                    .Recipients = recipients.Split({","c}, StringSplitOptions.RemoveEmptyEntries).ToList})
                            End While
                        End Using
                        Return New ObjectResult(Of List(Of Subscription))(result)
                    End Using
                End Using
            Catch ex As Exception
                Return New ObjectResult(Of List(Of Subscription))(My.Resources.DatabaseResources.RefreshingNotificationCacheFromDatabaseText, ex)
            End Try
        End Function

        ''' <summary>
        ''' Replaces the stored subscriptions of one notification class with the given ones.
        ''' </summary>
        Public Async Function WriteSubscriptionsAsync(notificationClass As NotificationClassEnum, subscriptions As List(Of Subscription), silentMode As Boolean) As Task(Of Boolean)
            Try
                Using connection As SqlConnection = Await MyriadDatabase.GetNewDbConnectionAsync()
                    Using transaction = connection.BeginTransaction()
                        Using command As New SqlCommand("DELETE FROM NotificationSubscriptions WHERE NotificationType>@First AND NotificationType<=@Last", connection, transaction)
                            Dim types = Subscription.GetAllNotificationTypesForClass(notificationClass)
                            command.Parameters.AddWithValue("@First", If(types.Any, CInt(types.Min) - 1, 0))
                            command.Parameters.AddWithValue("@Last", If(types.Any, CInt(types.Max), 0))
                            Await command.ExecuteNonQueryAsync()
                        End Using
                        For Each subscription In If(subscriptions, New List(Of Subscription))
                            Using command As New SqlCommand("INSERT INTO NotificationSubscriptions (NotificationType, NotificationReference, ChannelReference, IsEnabled, Recipients) VALUES (@NotificationType, @NotificationReference, @ChannelReference, @IsEnabled, @Recipients)", connection, transaction)
                                With command.Parameters
                                    .AddWithValue("@NotificationType", CInt(subscription.NotificationType))
                                    .AddWithValue("@NotificationReference", If(CObj(subscription.NotificationReference), DBNull.Value))
                                    .AddWithValue("@ChannelReference", If(subscription.ChannelReference.HasValue, CObj(subscription.ChannelReference.Value), DBNull.Value))
                                    .AddWithValue("@IsEnabled", subscription.IsEnabled)
                                    .AddWithValue("@Recipients", String.Join(",", subscription.Recipients))
                                End With
                                Await command.ExecuteNonQueryAsync()
                            End Using
                        Next
                        transaction.Commit()
                    End Using
                End Using
                Return True
            Catch ex As Exception
                ___BRDebug.ReportError(My.Resources.DatabaseResources.RefreshingNotificationCacheFromDatabaseText, ex, silentMode)
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Removes the subscriptions of one class that name the given reference, e.g. a task's.
        ''' </summary>
        Public Async Function DeleteSubscriptionsAsync(notificationClass As NotificationClassEnum, notificationReference As String, silentMode As Boolean) As Task(Of Boolean)
            Try
                Using connection As SqlConnection = Await MyriadDatabase.GetNewDbConnectionAsync()
                    Using command As New SqlCommand("DELETE FROM NotificationSubscriptions WHERE NotificationReference=@NotificationReference AND NotificationType>@First AND NotificationType<=@Last", connection)
                        Dim types = Subscription.GetAllNotificationTypesForClass(notificationClass)
                        command.Parameters.AddWithValue("@NotificationReference", If(notificationReference, ""))
                        command.Parameters.AddWithValue("@First", If(types.Any, CInt(types.Min) - 1, 0))
                        command.Parameters.AddWithValue("@Last", If(types.Any, CInt(types.Max), 0))
                        Await ExecuteNonQueryRetryAsync(command, 5, 250)
                    End Using
                End Using
                Return True
            Catch ex As Exception
                ___BRDebug.ReportError(My.Resources.DatabaseResources.RefreshingNotificationCacheFromDatabaseText, ex, silentMode)
                Return False
            End Try
        End Function
    End Class
End Namespace
