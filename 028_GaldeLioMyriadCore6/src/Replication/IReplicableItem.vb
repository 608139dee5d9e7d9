Namespace Replication

    ''' <summary>
    ''' Something whose changes can be recorded between multiple data sources
    ''' </summary>
    Public Interface IReplicableItem

        ''' <summary>
        ''' Local database's reference - different data sources each have different references which is why Guid is used
        ''' </summary>
        Property Reference As Integer

        ''' <summary>
        ''' Unique global identifier
        ''' </summary>
        Property Guid As Guid

        ''' <summary>
        ''' The time this item's details changed for the last time 
        ''' </summary>
        Property LastModifiedUtc As Date

        ''' <summary>
        ''' Common name of this item
        ''' </summary>
        Property Name As String
        ''' <summary>
        ''' The only read-only member, so code working through this interface can set the other four
        ''' members but never this one.
        ''' </summary>
        ReadOnly Property Summary As String

    End Interface


End Namespace
