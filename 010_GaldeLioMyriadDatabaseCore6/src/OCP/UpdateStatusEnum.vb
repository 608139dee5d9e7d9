' Update statuses with Description labels, numbered implicitly from OK at 0 to DelaySend at 5, so
' reordering the members changes their values.
Imports System.ComponentModel

Namespace OCP
    Public Enum UpdateStatusEnum
        <Description("OK")> OK
        <Description("Updating")> Updating
        <Description("Failed")> Failed
        <Description("Cancelling")> Cancelling
        <Description("")> Unknown
        <Description("Delay Send")> DelaySend
    End Enum
End Namespace
