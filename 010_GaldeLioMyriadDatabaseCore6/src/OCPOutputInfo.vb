' Describes one configured output as a replicable record: the identity, timestamp and name members
' satisfy IReplicableItem, and Summary simply returns Destination.
Imports GaldeLio.MyriadCore6.Replication

Public Class OCPOutputInfo
    Implements IReplicableItem

    Public Property Reference As Integer Implements IReplicableItem.Reference

    Public Property Guid As Guid Implements IReplicableItem.Guid

    Public Property LastModifiedUtc As Date Implements IReplicableItem.LastModifiedUtc

    Public Property OutputType As OCP.OutputTypeEnum

    ''' <summary>
    ''' Starts as an empty string rather than Nothing.
    ''' </summary>
    Public Property OutputTypeReference As String = ""

    Public Property Name As String Implements IReplicableItem.Name

    Public ReadOnly Property Summary As String Implements IReplicableItem.Summary
        Get
            Return Destination
        End Get
    End Property

    Public Property Destination As String

    Public Property OutputIndex As Integer
End Class
