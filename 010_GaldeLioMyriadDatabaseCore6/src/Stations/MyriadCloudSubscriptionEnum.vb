Imports GaldeLio.Common6
Namespace Stations

    ''' <remarks>
    ''' DO *NOT* REORDER THE VALUES IN THIS ENUM, JUST ADD TO AT THE END.
    ''' These numbers get put into store databases so we can't change existing ones,
    ''' and we need to set the values explicitly to prevent errors if new values inadvertently
    ''' inserted inbetween. If adding a value, take a look at the MyriadAccountTypeEnumFromSubscriptionLevelEnum
    ''' function to see if its associated account types need to be defined.
    ''' </remarks>
    Public Enum MyriadCloudSubscriptionEnum As Integer
        ''' <summary>
        ''' An unset field or Nothing converts to zero, which reads as None.
        ''' </summary>
        None = 0
        Basic = 1
        Standard = 2
        Pro = 3
        ''' <summary>
        ''' New tiers go after this with explicit numbers, because stored values map back by number.
        ''' </summary>
        Ultimate = 4
    End Enum

End Namespace
