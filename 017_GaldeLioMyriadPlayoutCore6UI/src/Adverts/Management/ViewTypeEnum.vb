' Two report kinds, advert or log, each with a display caption.
Imports System.ComponentModel

Namespace Adverts.Management
Public Enum ViewTypeEnum
    <Description("Advert Report")>
    Adverts = 0
    <Description("Log Report")>
    Log = 1
End Enum
End Namespace
