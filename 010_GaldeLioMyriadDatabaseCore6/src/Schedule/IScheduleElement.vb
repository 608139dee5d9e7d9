' A common contract for schedule elements such as clocks, clock assignment sets and station rules.
' It exposes their reference, owning station, default flag, deletion state and display text.
Namespace Schedule
    Public Interface IScheduleElement
        Enum ScheduleElementType
            Clock
            ClockAssignmentSet
            StationRules
            ''' <summary>
            ''' ClockAssignments is an alias that shares ClockAssignmentSet's implicit value of 1.
            ''' </summary>
            ClockAssignments = ClockAssignmentSet
        End Enum

        ReadOnly Property ElementReference As Integer
        Property StationId As Integer
        ReadOnly Property ElementName As String
        ReadOnly Property HasDateRange As Boolean
        ReadOnly Property HasIsDefault As Boolean
        Property IsDefault As Boolean
        ReadOnly Property IsDeleted As Boolean
        Property SecondaryInformation As String
        Property TertiaryInformation As String

    End Interface
End Namespace
