''' <summary>
''' Extends the List(Of LogItem) collection to simplify searching it for all known forms of referencing
''' </summary>
Public Class LogItemsList
    Inherits List(Of LogItem)
    Implements IDisposable


    ''' <summary>
    ''' Returns the position of the first item whose Reference equals logReference, or -1 when none
    ''' match; the query runs over a snapshot made by ToList, and the match is then located in the
    ''' list itself with IndexOf.
    ''' </summary>
    Public Function IndexOfLogReference(ByVal logReference As Integer) As Integer

        Dim query = From logItem In Me.ToList
                    Where logItem.Reference.Equals(logReference)
                    Select logItem

        If Not query.Any Then Return -1
        Return IndexOf(query.FirstOrDefault)

    End Function

    ''' <summary>
    ''' Does the same lookup by Reference and also returns -1 when nothing matches; First is reached
    ''' only after Any has found a match, so it cannot throw for an empty result.
    ''' </summary>
    Public Function IndexOfReference(ByVal reference As Integer) As Integer

        Dim query = From l In Me.ToList
                    Where l.Reference.Equals(reference)
                    Select l

        If Not query.Any Then Return -1
        Return IndexOf(query.First)

    End Function

    ''' <summary>
    ''' Passes the sequence's base and index to the two-integer overload, so both overloads match
    ''' items the same way.
    ''' </summary>
    Public Function IndexOfItemSequence(ByVal itemSequence As LogItemSequence) As Integer

        Return IndexOfItemSequence(itemSequence.SequenceBase, itemSequence.SequenceIndex)

    End Function

    ''' <summary>
    ''' An item matches only when both SequenceBase and SequenceIndex are equal; the result is -1
    ''' when no item matches both.
    ''' </summary>
    Public Function IndexOfItemSequence(ByVal sequenceBase As Integer, ByVal sequenceIndex As Integer) As Integer

        Dim query = From l In Me.ToList
                    Where l.SequenceBase = sequenceBase And l.SequenceIndex = sequenceIndex
                    Select l

        If Not query.Any Then Return -1
        Return IndexOf(query.FirstOrDefault)

    End Function

    Public Function ContainsItemSequence(ByVal itemSequence As LogItemSequence) As Boolean

        Return ContainsItemSequence(itemSequence.SequenceBase, itemSequence.SequenceIndex)

    End Function

    ''' <summary>
    ''' True when at least one item matches both values; duplicate matches make no difference to the
    ''' result.
    ''' </summary>
    Public Function ContainsItemSequence(ByVal sequenceBase As Integer, ByVal sequenceIndex As Integer) As Boolean

        Return (From l In Me.ToList
                Where l.SequenceBase = sequenceBase And l.SequenceIndex = sequenceIndex
                Select l).Any

    End Function

    Public Function ContainsReference(ByVal reference As Integer) As Boolean

        Return (From l In Me.ToList
                Where l.Reference.Equals(reference)
                Select l).Any

    End Function

    ''' <summary>
    ''' Gives the first item whose Reference matches, or the default LogItem value when none does,
    ''' so callers must check the result before use.
    ''' </summary>
    Public Function ItemByReference(ByVal reference As Integer) As LogItem

        Return (From lv In Me.ToList
                Where lv.Reference.Equals(reference)
                Select lv).FirstOrDefault

    End Function

    ''' <summary>
    ''' Initialises a new instance of the LogItemsList class that is empty
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Copies the items of itemsList in their order; a Nothing argument gives an empty list instead
    ''' of an exception.
    ''' </summary>
    Public Sub New(ByVal itemsList As List(Of LogItem))
        MyBase.New()

        If itemsList IsNot Nothing Then
            For Each logItem In itemsList
                Add(logItem)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Adds the items to the LogItemsList Collection
    ''' </summary>
    Public Sub AddItems(ByVal items As LogItems)
        ' Appends each item in enumeration order, and a Nothing argument adds nothing.
        If items IsNot Nothing Then
            For Each item As LogItem In items
                Add(item)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Adds the items to the LogItemsList Collection
    ''' </summary>
    Public Sub AddItems(ByVal items As IEnumerable(Of LogItem))
        ' Works like the LogItems overload but takes any sequence of LogItem, such as a query
        ' result; Nothing is ignored.
        If items IsNot Nothing Then
            For Each item As LogItem In items
                Add(item)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Inserts a LogItems object into a collection at the specified index
    ''' </summary>
    Public Sub InsertItems(ByVal index As Integer, ByVal items As LogItems)
        If items IsNot Nothing Then
            ' Inserts from last to first at the same index so the block keeps its order: for A,B,C
            ' at index 2, C goes to 2, then B to 2 (C moves to 3), then A to 2, giving A,B,C at
            ' positions 2 to 4.
            For i = items.Count - 1 To 0 Step -1
                Insert(index, items(i))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Set on the first Dispose so that later calls do nothing.
    ''' </summary>
    Private disposedValue As Boolean

    Protected Overridable Sub Dispose(disposing As Boolean)

        If Not disposedValue Then
            ' The list is emptied only on an explicit Dispose; with disposing False only the flag
            ' is set.
            If disposing Then
                'release managed resources
                Clear()

            End If

            disposedValue = True
        End If

    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose

        'Do not change this code. Put cleanup code in Dispose(disposing) above.
        Dispose(True)
        GC.SuppressFinalize(Me)

    End Sub

End Class 'LogItemsList
