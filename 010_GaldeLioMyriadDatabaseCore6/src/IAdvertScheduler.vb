' Defines an advert scheduler that runs cancellably, reports overall and per-step progress, and
' returns a BooleanResult.
Imports System.Threading
Imports GaldeLio.Common6

Public Interface IAdvertScheduler
    Property CurrentProgress As ProgressItem
    Property SingleProgress As ProgressItem
    Function ScheduleAdvertsAsync(ct As CancellationToken) As Task(Of BooleanResult)
End Interface
