' Declares a delegate for asynchronously obtaining a Clock, plus private bit flags that combine
' success and failure outcomes.
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.DuplicationManagement
Imports GaldeLio.MyriadDatabaseCore6.Licensing
Imports GaldeLio.MyriadDatabaseCore6.Media
Imports GaldeLio.MyriadDatabaseCore6.RotatingCategories
Imports GaldeLio.MyriadDatabaseCore6.Schedule
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Rules
Imports GaldeLio.MyriadDatabaseCore6.Scheduling
Imports GaldeLio.MyriadDatabaseCore6.StationExports
Imports GaldeLio.MyriadMediaEngineCore6
Imports Microsoft.CognitiveServices.Speech

Partial Public Class AutoSchedule

  ''' <summary>
  ''' The destination hour is nullable, so a caller may pass none.
  ''' </summary>
  Public Delegate Function PromptForClockSettingsAsync(sender As AutoSchedule, parentElement As FrameworkElement, database As MyriadDatabase, station As StationInfo, destinationHourUtc As Date?) As Task(Of Clock)

  ''' <summary>
  ''' With bit flags, SomeSuccess Or SomeFailed gives 3 for a mixed outcome, and 0 has neither bit
  ''' set.
  ''' </summary>
  <Flags>
  Private Enum LogWorkResultFlags As Integer
    NoWorkNeeded = 0
    SomeSuccess = 1
    SomeFailed = 2
  End Enum

End Class
