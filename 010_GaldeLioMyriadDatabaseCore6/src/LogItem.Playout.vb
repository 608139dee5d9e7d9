Imports System.Runtime.Serialization

''' <summary>
''' What the play engine keeps on a log item while it plays: when a queued item becomes due (is
''' armed), the item's own id, and which split break or split group a split item stands for.
''' </summary>
Partial Public Class LogItem

    ''' <summary>
    ''' The id a stand-in item gets that was made up by the engine and is not stored in the log.
    ''' </summary>
    Public Shared ReadOnly FakeGuid As New Guid("ffffffff-ffff-ffff-ffff-ffffffffffff")

    ''' <summary>
    ''' When a queued item becomes due. Left at its default, the item is due at once.
    ''' </summary>
    <DataMember(EmitDefaultValue:=False)> Public Property ArmDateTime As DateTime

    <DataMember(EmitDefaultValue:=False)> Public Property ItemGuid As Guid

    ''' <summary>
    ''' The split break (SplitBreak.SplitId) a split item stands for.
    ''' </summary>
    <DataMember(EmitDefaultValue:=False)> Public Property SplitSequence As Integer

    ''' <summary>
    ''' The split group (SplitGroup.GroupId) a split item belongs to.
    ''' </summary>
    <DataMember(EmitDefaultValue:=False)> Public Property GroupSplitSequence As Integer

End Class
