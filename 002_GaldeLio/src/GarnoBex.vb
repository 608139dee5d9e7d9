Namespace Global
''' <summary>
''' The station cloud's API under the name its callers import (Imports GarnoBex): the shared members
''' of GaldeLio.BroadcastDotRadio.
''' </summary>
<GaldeLio.Localisation.NotLocalizable>
Public Class GarnoBex
    Inherits GaldeLio.BroadcastDotRadio
End Class
End Namespace
