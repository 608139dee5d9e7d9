Imports GaldeLio.Common6

Namespace MyriadTasks
    Friend Class ConsoleLogProvider
        Implements Quartz.Logging.ILogProvider

        Public Function GetLogger(name As String) As Quartz.Logging.Logger Implements Quartz.Logging.ILogProvider.GetLogger
            Return Function(level As Quartz.Logging.LogLevel, func As Func(Of String), exception As Exception, parameters As Object()) As Boolean

                       ' Read on every call, so switching debug on or off applies to loggers
                       ' already handed out.
                       Dim minLevel As Quartz.Logging.LogLevel = Quartz.Logging.LogLevel.Info
                       If ___BRDebug.DebugEnabled Then
                           minLevel = Quartz.Logging.LogLevel.Debug
                       End If

                       If level >= minLevel AndAlso func IsNot Nothing Then
                           ' The whole line, prefix included, is used as the format string for the
                           ' parameters.
                           Console.WriteLine("[" & Date.Now.ToLongTimeString() & "] [" & level.ToString() & "] " & func(), parameters)
                       End If
                       ' Returning True reports every level as enabled, whatever the minimum.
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
