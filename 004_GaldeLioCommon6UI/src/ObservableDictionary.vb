Imports System.Collections.Specialized
Imports System.ComponentModel

''' <summary>
''' A dictionary that tells bound views when it changes. A dictionary has no positions to report,
''' so every change is raised as a Reset, with Count, Keys, Values and the indexer.
''' </summary>
Public Class ObservableDictionary(Of TKey, TValue)
    Implements IDictionary(Of TKey, TValue), INotifyCollectionChanged, INotifyPropertyChanged

    Private ReadOnly _Dictionary As New Dictionary(Of TKey, TValue)

    Public Event CollectionChanged As NotifyCollectionChangedEventHandler Implements INotifyCollectionChanged.CollectionChanged
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Public Sub New()
    End Sub

    Public Sub New(dictionary As IDictionary(Of TKey, TValue))
        _Dictionary = New Dictionary(Of TKey, TValue)(dictionary)
    End Sub

    Default Public Property Item(key As TKey) As TValue Implements IDictionary(Of TKey, TValue).Item
        Get
            Return _Dictionary(key)
        End Get
        Set(value As TValue)
            _Dictionary(key) = value
            OnChanged()
        End Set
    End Property

    Public ReadOnly Property Keys As ICollection(Of TKey) Implements IDictionary(Of TKey, TValue).Keys
        Get
            Return _Dictionary.Keys
        End Get
    End Property

    Public ReadOnly Property Values As ICollection(Of TValue) Implements IDictionary(Of TKey, TValue).Values
        Get
            Return _Dictionary.Values
        End Get
    End Property

    Public ReadOnly Property Count As Integer Implements ICollection(Of KeyValuePair(Of TKey, TValue)).Count
        Get
            Return _Dictionary.Count
        End Get
    End Property

    Public ReadOnly Property IsReadOnly As Boolean Implements ICollection(Of KeyValuePair(Of TKey, TValue)).IsReadOnly
        Get
            Return False
        End Get
    End Property

    Public Sub Add(key As TKey, value As TValue) Implements IDictionary(Of TKey, TValue).Add
        _Dictionary.Add(key, value)
        OnChanged()
    End Sub

    Public Sub Add(item As KeyValuePair(Of TKey, TValue)) Implements ICollection(Of KeyValuePair(Of TKey, TValue)).Add
        Add(item.Key, item.Value)
    End Sub

    ''' <summary>
    ''' Adds every pair, then raises one change. A key already held throws, as Add does, after
    ''' the pairs before it were added.
    ''' </summary>
    Public Sub AddRange(items As IEnumerable(Of KeyValuePair(Of TKey, TValue)))
        Try
            For Each pair In items
                _Dictionary.Add(pair.Key, pair.Value)
            Next
        Finally
            OnChanged()
        End Try
    End Sub

    Public Function ContainsKey(key As TKey) As Boolean Implements IDictionary(Of TKey, TValue).ContainsKey
        Return _Dictionary.ContainsKey(key)
    End Function

    Public Function Contains(item As KeyValuePair(Of TKey, TValue)) As Boolean Implements ICollection(Of KeyValuePair(Of TKey, TValue)).Contains
        Return DirectCast(_Dictionary, ICollection(Of KeyValuePair(Of TKey, TValue))).Contains(item)
    End Function

    Public Function TryGetValue(key As TKey, ByRef value As TValue) As Boolean Implements IDictionary(Of TKey, TValue).TryGetValue
        Return _Dictionary.TryGetValue(key, value)
    End Function

    Public Function Remove(key As TKey) As Boolean Implements IDictionary(Of TKey, TValue).Remove
        If Not _Dictionary.Remove(key) Then Return False
        OnChanged()
        Return True
    End Function

    Public Function Remove(item As KeyValuePair(Of TKey, TValue)) As Boolean Implements ICollection(Of KeyValuePair(Of TKey, TValue)).Remove
        If Not DirectCast(_Dictionary, ICollection(Of KeyValuePair(Of TKey, TValue))).Remove(item) Then Return False
        OnChanged()
        Return True
    End Function

    Public Sub Clear() Implements ICollection(Of KeyValuePair(Of TKey, TValue)).Clear
        If _Dictionary.Count = 0 Then Exit Sub
        _Dictionary.Clear()
        OnChanged()
    End Sub

    Public Sub CopyTo(array() As KeyValuePair(Of TKey, TValue), arrayIndex As Integer) Implements ICollection(Of KeyValuePair(Of TKey, TValue)).CopyTo
        DirectCast(_Dictionary, ICollection(Of KeyValuePair(Of TKey, TValue))).CopyTo(array, arrayIndex)
    End Sub

    Public Function GetEnumerator() As IEnumerator(Of KeyValuePair(Of TKey, TValue)) Implements IEnumerable(Of KeyValuePair(Of TKey, TValue)).GetEnumerator
        Return _Dictionary.GetEnumerator()
    End Function

    Private Function GetEnumeratorUntyped() As IEnumerator Implements IEnumerable.GetEnumerator
        Return _Dictionary.GetEnumerator()
    End Function

    Private Sub OnChanged()
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(NameOf(Count)))
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Item[]"))
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(NameOf(Keys)))
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(NameOf(Values)))
        RaiseEvent CollectionChanged(Me, New NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Reset))
    End Sub

End Class
