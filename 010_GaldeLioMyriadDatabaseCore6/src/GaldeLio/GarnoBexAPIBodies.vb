' Request bodies for the listener-request accept and reject endpoints: accepting sends an
' estimated air date, and rejecting sends a reason typed as the status enum.
Imports GaldeLio.MyriadDatabaseCore6
Namespace Global.GaldeLio
Public Class BDotRListenerRequestStatusAcceptBody
    'POST /api/listenerRequest/{id}/accept
    Public Property estimatedAirDate As Date
End Class
Public Class BDotRListenerRequestStatusRejectBody
    'POST /api/listenerRequest/{id}/reject
    Public Property reason As GarnoBexListenerRequest.BdotRListenerRequestStatusEnum
End Class

End Namespace
