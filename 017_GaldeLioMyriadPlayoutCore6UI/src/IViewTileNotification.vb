' Implementers raise SendEventNotification, passing themselves and an EventNotificationStructure
' payload.
Imports GaldeLio.MyriadPlayoutCore6

Public Interface IViewTileNotification
    Event SendEventNotification(ByVal sender As IViewTileNotification, ByVal notification As EventNotificationStructure)
End Interface
