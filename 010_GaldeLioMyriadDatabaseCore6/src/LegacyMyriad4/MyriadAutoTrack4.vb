' Stand-in: the importer of clock and global rule sets from a Myriad v4/SE AutoTrack database.
' The tables that hold AutoTrack's rule sets are not in this tree (only its artist groups are), so
' every read and import refuses with a message saying so; the callers' import paths run up to it.
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Rules

Namespace LegacyMyriad4

    Public Class MyriadAutoTrack4

        ''' <summary>
        ''' A clock rules set read from AutoTrack, to merge into station rules.
        ''' </summary>
        Public Class ClockRulesSet
        End Class

        Private Shared Function CannotReadException(atDbName As String) As Exception
            Return New NotSupportedException($"The AutoTrack clock and global rules of the Myriad v4/SE database '{atDbName}' can't be read by this version.")
        End Function

        ''' <summary>
        ''' The clock rules sets of the AutoTrack database: reference to name.
        ''' </summary>
        Public Shared Function ReadClockRulesNamesAsync(sqlConnSettings As SqlConnectionSettings, atDbName As String) As Task(Of ObjectResult(Of Dictionary(Of String, String)))
            Return Task.FromException(Of ObjectResult(Of Dictionary(Of String, String)))(CannotReadException(atDbName))
        End Function

        ''' <summary>
        ''' The global rules sets of the AutoTrack database: reference to name.
        ''' </summary>
        Public Shared Function ReadGlobalRulesNamesAsync(sqlConnSettings As SqlConnectionSettings, atDbName As String) As Task(Of ObjectResult(Of Dictionary(Of String, String)))
            Return Task.FromException(Of ObjectResult(Of Dictionary(Of String, String)))(CannotReadException(atDbName))
        End Function

        Public Shared Function ReadClockRulesSetFromAutoTrackAsync(database As MyriadDatabase, sqlConnSettings As SqlConnectionSettings, atDbName As String, clockRulesReference As String) As Task(Of ClockRulesSet)
            Return Task.FromException(Of ClockRulesSet)(CannotReadException(atDbName))
        End Function

        ''' <summary>
        ''' Merges the weightings etc. of the clock rules set into the station rules.
        ''' </summary>
        Public Shared Sub MergeClockRulesIntoStationRules(clockRules As ClockRulesSet, stationRules As StationRules, schedulePlusFeaturesEnabled As Boolean)
            Throw New NotSupportedException("AutoTrack clock rules can't be merged by this version.")
        End Sub

        ''' <summary>
        ''' Imports the AutoTrack default global rules as new station rules.
        ''' </summary>
        Public Shared Function ImportGlobalRulesFromAutoTrackAsync(database As MyriadDatabase, stationId As Integer, schedulePlusFeaturesEnabled As Boolean,
                                                                   sqlConnSettings As SqlConnectionSettings, atDbName As String, silentMode As Boolean) As Task(Of BooleanResult)
            Return Task.FromResult(New BooleanResult(False, CannotReadException(atDbName).Message))
        End Function

        ''' <summary>
        ''' Imports each AutoTrack clock rules set, merged with the default global rules, as new
        ''' station rules.
        ''' </summary>
        Public Shared Function ImportClockRulesFromAutoTrackAsync(database As MyriadDatabase, stationId As Integer, schedulePlusFeaturesEnabled As Boolean,
                                                                  atDbName As String, silentMode As Boolean) As Task(Of BooleanResult)
            Return Task.FromResult(New BooleanResult(False, CannotReadException(atDbName).Message))
        End Function

        ''' <summary>
        ''' Imports one clock rules set and one global rules set as a single new station rules set.
        ''' </summary>
        Public Shared Function ImportClockAndGlobalRulesAsStationRulesAsync(database As MyriadDatabase, stationId As Integer, schedulePlusFeaturesEnabled As Boolean,
                                                                            atDbName As String, clockRulesReference As String, globalRulesReference As String,
                                                                            stationRulesName As String) As Task(Of BooleanResult)
            Return Task.FromResult(New BooleanResult(False, CannotReadException(atDbName).Message))
        End Function

    End Class

End Namespace
