Imports GaldeLio.MyriadPlayoutCore6.Connections
Imports GaldeLio.MyriadPlayoutCore6.Connections.MyriadNetwork

Namespace Splits
    Partial Public Class SplitManager
        Inherits MyriadConnectionBase
        Implements ISplitManager

    End Class
End Namespace
