' One feed entry's title, text and UTC timestamp; default values are left out when serialized.
Imports System.Runtime.Serialization

Namespace SmartInfo.Custom
Public Class CustomItem

<DataMember(EmitDefaultValue:=False)>
Public Property Title As String

<DataMember(EmitDefaultValue:=False)>
Public Property Value As String

<DataMember(EmitDefaultValue:=False)>
Public Property LastUpdatedUtc As Date


End Class
End Namespace
