' Marks the core remote application version type as a serialisable data contract.
Imports System.Runtime.Serialization

<DataContract>
Public Class ApplicationVersion
    Inherits GaldeLio.MyriadCore6.CoreClasses.RemoteApplicationVersion

End Class
