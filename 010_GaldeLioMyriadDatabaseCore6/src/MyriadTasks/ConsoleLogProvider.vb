' Supplies Quartz with loggers that write to the console. Each logger is a delegate that drops
' messages below the minimum level, formats the rest and writes one line with a timestamp. Nested
' and mapped contexts throw NotImplementedException.
Imports GaldeLio.Common6

Namespace MyriadTasks
    Friend Class ConsoleLogProvider
        Implements Quartz.Logging.ILogProvider

        Public Function GetLogger(name As String) As Quartz.Logging.Logger Implements Quartz.Logging.ILogProvider.GetLogger
            Return Function(level As Quartz.Logging.LogLevel, func As Func(Of String), exception As Exception, parameters As Object()) As Boolean

                       ' The minimum level is read again on every call, so turning ___BRDebug
                       ' debugging on or off takes effect without making a new logger.
                       Dim minLevel As Quartz.Logging.LogLevel = Quartz.Logging.LogLevel.Info
                       If ___BRDebug.DebugEnabled Then
                           minLevel = Quartz.Logging.LogLevel.Debug
                       End If

                       If level >= minLevel AndAlso func IsNot Nothing Then
                           ' Only the message is formatted with the parameters; it is written as
                           ' it stands when there are none or it is not a valid format string.
                           Dim message As String = func()
                           If parameters IsNot Nothing AndAlso parameters.Length > 0 Then
                               Try
                                   message = String.Format(message, parameters)
                               Catch ex As FormatException
                               End Try
                           End If
                           ' The timestamp is the local time of day with no date, followed by the
                           ' level name.
                           Console.WriteLine("[" & Date.Now.ToLongTimeString() & "] [" & level.ToString() & "] " & message)
                       End If
                       ' Returns True in every case, whether or not a line was written, and also
                       ' when func is Nothing.
                       Return True
                   End Function
        End Function

        Public Function OpenNestedContext(message As String) As IDisposable Implements Quartz.Logging.ILogProvider.OpenNestedContext
            Throw New NotImplementedException()
        End Function

        Public Function OpenMappedContext(key As String, value As Object, Optional destructure As Boolean = False) As IDisposable Implements Quartz.Logging.ILogProvider.OpenMappedContext
            Throw New NotImplementedException()
        End Function
    End Class
End Namespace
