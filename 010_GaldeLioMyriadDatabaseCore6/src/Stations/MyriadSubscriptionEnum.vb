' Subscription tiers numbered 1 to 4, with zero meaning None.
Namespace Stations
Public Enum MyriadSubscriptionEnum
    None = 0
    Basic = 1
    Standard = 2
    Pro = 3
    Ultimate = 4
End Enum
End Namespace
