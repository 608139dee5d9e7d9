''' <summary>
''' Contract for a traffic provider that reads a traffic report from its source asynchronously.
''' </summary>
Public Interface ISmartInfoTrafficProvider
    Inherits SmartInfo.ISmartInfoProviderBase
    Function ReadFromSourceAsync(silentMode As Boolean) As Task(Of SmartInfo.Traffic.TrafficReport)
End Interface
