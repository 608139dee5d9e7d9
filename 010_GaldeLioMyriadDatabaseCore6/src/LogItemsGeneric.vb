''' <summary>
''' Represents a collection of Log Items generic list so that it has the facility of inserting a collection of log items.
''' </summary>
''' <typeparam name="T"></typeparam>
''' <remarks></remarks>
Public Class LogItemsGeneric(Of T As {LogItem})
    Inherits ObjectModel.ObservableCollection(Of T)
    Implements IDisposable

    Private _DisposedValue As Boolean    ' To detect redundant calls

    ''' <summary>
    ''' Returns the index of the first log item that matches the specified itemsequence parameter.
    ''' </summary>
    ''' <param name="itemSequence"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IndexOfItemSequence(itemSequence As LogItemSequence) As Integer
        ' itemSequence must not be Nothing, because its members are read directly.
        Return IndexOfItemSequence(itemSequence.SequenceBase, itemSequence.SequenceIndex)
    End Function


    ''' <summary>
    ''' Returns the index of the first log item that matches the specified itemsequence parameter.
    ''' </summary>
    ''' <param name="sequenceBase"></param>
    ''' <param name="sequenceIndex"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IndexOfItemSequence(sequenceBase As Integer, sequenceIndex As Integer) As Integer
        ' This searches a copy of the items. The non-short-circuiting And always evaluates both
        ' comparisons.
        Dim query = From logItem As T In Me.Items.ToList
                    Where logItem.SequenceBase = sequenceBase And logItem.SequenceIndex = sequenceIndex
                    Select logItem

        ' -1 when no entry has both this base and this index.
        If Not query.Any Then Return -1

        ' This is the position of the first matching entry, as located by IndexOf.
        Return Me.IndexOf(query.FirstOrDefault)
    End Function

    Public Function ContainsItemSequence(itemSequence As LogItemSequence) As Boolean
        Return ContainsItemSequence(itemSequence.SequenceBase, itemSequence.SequenceIndex)
    End Function


    ''' <summary>
    ''' Determines whether any log item matches the specified itemsequence parameter.
    ''' </summary>
    ''' <param name="sequenceBase"></param>
    ''' <param name="sequenceIndex"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ContainsItemSequence(sequenceBase As Integer, sequenceIndex As Integer) As Boolean
        Dim query = From l As T In Me.Items.ToList
                    Where l.SequenceBase = sequenceBase And l.SequenceIndex = sequenceIndex
                    Select l

        Return query.Any
    End Function

    ''' <summary>
    ''' Returns the index of the first log item that matches the specified reference value.
    ''' </summary>
    ''' <param name="reference"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IndexOfReference(reference As Integer) As Integer
        Dim query = From logItem As T In Me.Items.ToList
                    Where logItem.Reference.Equals(reference)
                    Select logItem

        If Not query.Any Then Return -1

        ' First cannot throw here, because Any has already confirmed a match.
        Return Me.IndexOf(query.First)
    End Function

    Public Function ContainsReference(reference As Integer) As Boolean
        Dim query = From l As T In Me.Items.ToList
                    Where l.Reference.Equals(reference)
                    Select l

        Return query.Any
    End Function

    Public Function ItemByReference(reference As Integer) As T
        Dim query = From log In Me.Items.ToList
                    Where log.Reference.Equals(reference)
                    Select log

        ' Nothing (the default of T) when no entry has this reference.
        Return query.FirstOrDefault
    End Function

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(itemsList As List(Of T))
        MyBase.New()

        ' A null list gives an empty collection rather than an exception.
        If itemsList Is Nothing Then Return

        ' Each Add raises its own CollectionChanged notification.
        For Each logItem In itemsList
            Me.Add(logItem)
        Next
    End Sub

    Public Sub New(itemsList As IEnumerable(Of T))
        MyBase.New()

        If itemsList Is Nothing Then Return

        For Each logItem In itemsList
            Me.Add(logItem)
        Next
    End Sub

    Public Sub AddItems(items As IEnumerable(Of T))
        If items Is Nothing Then Return

        For Each logItem In items
            Add(logItem)
        Next
    End Sub

    Public Sub InsertItems(index As Integer, items As IEnumerable(Of T))
        ' A null sequence inserts nothing.
        If items Is Nothing Then Return

        ' Inserting in reverse at one index keeps the given order: A, B, C inserted at 2 end up at
        ' 2, 3 and 4. The loop bounds are read once, before the first insert.
        For i = items.Count - 1 To 0 Step -1
            Me.Insert(index, items(i))
        Next
    End Sub


    ''' <summary>
    ''' Returns the index of the first log item that matches the specified reference value.
    ''' </summary>
    ''' <param name="logReference"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function IndexOfLogReference(logReference As Integer) As Integer
        ' This is the same lookup as IndexOfReference and returns -1 when no entry matches.
        Dim results = From logItem In Me.Items.ToList
                      Where logItem.Reference.Equals(logReference)
                      Select logItem

        If results.Any Then
            Return Me.IndexOf(results.FirstOrDefault)
        Else
            Return -1
        End If
    End Function

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me._DisposedValue Then
            If disposing Then
                ' Clear raises a reset notification to listeners before the instance is marked
                ' disposed.
                Me.Clear()
            End If
            Me._DisposedValue = True
        End If
    End Sub
#Region " IDisposable Support "
    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean).
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
