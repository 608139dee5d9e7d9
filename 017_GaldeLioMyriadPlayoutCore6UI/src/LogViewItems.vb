Imports System.Collections.ObjectModel
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadPlayoutCore6

''' <summary>
''' The log items the log view shows at present, with the one that is highlit. The highlight is
''' kept as an index; -1 means nothing is highlit.
''' </summary>
Public Class LogViewItems
    Inherits ObservableCollection(Of QaeLogItemViewModel)

    Public Event HighlitItemChanged(sender As LogViewItems, item As QaeLogItemViewModel)

    Private _HighlitIndex As Integer = -1

    ''' <summary>
    ''' An index outside the list clears the highlight.
    ''' </summary>
    Public Property HighlitIndex As Integer
        Get
            If _HighlitIndex >= Count Then Return -1
            Return _HighlitIndex
        End Get
        Set(value As Integer)
            If value < 0 OrElse value >= Count Then value = -1
            If _HighlitIndex <> value Then
                _HighlitIndex = value
                TriggerHighlitItemChanged()
            End If
        End Set
    End Property

    Public ReadOnly Property HighlitItem As QaeLogItemViewModel
        Get
            Dim index = HighlitIndex
            Return If(index < 0, Nothing, Me(index))
        End Get
    End Property

    ''' <summary>
    ''' The sequence of the highlit item, or an empty sequence when nothing is highlit. Setting a
    ''' sequence that is not in the list clears the highlight.
    ''' </summary>
    Public Property HighlitSequence As LogItemSequence
        Get
            Return If(HighlitItem?.LogItem Is Nothing, New LogItemSequence, HighlitItem.LogItem.ItemSequence)
        End Get
        Set(value As LogItemSequence)
            HighlitIndex = IndexOfItemSequence(value)
        End Set
    End Property

    ''' <summary>
    ''' The log reference of the highlit item, 0 when nothing is highlit.
    ''' </summary>
    Public Property HighlitReference As Integer
        Get
            Return If(HighlitItem?.LogItem Is Nothing, 0, HighlitItem.LogItem.Reference)
        End Get
        Set(value As Integer)
            HighlitIndex = IndexOfReference(value)
        End Set
    End Property

    ''' <summary>
    ''' Items match on sequence base and index; the reference is not compared.
    ''' </summary>
    Public Function IndexOfItemSequence(sequence As LogItemSequence) As Integer
        For i = 0 To Count - 1
            Dim itemSequence = Me(i).LogItem?.ItemSequence
            If itemSequence IsNot Nothing AndAlso itemSequence.Value.SequenceBase = sequence.SequenceBase AndAlso itemSequence.Value.SequenceIndex = sequence.SequenceIndex Then Return i
        Next
        Return -1
    End Function

    Public Function IndexOfReference(reference As Integer) As Integer
        If reference = 0 Then Return -1
        For i = 0 To Count - 1
            If Me(i).LogItem IsNot Nothing AndAlso Me(i).LogItem.Reference = reference Then Return i
        Next
        Return -1
    End Function

    Public Function ContainsReference(reference As Integer) As Boolean
        Return IndexOfReference(reference) >= 0
    End Function

    Public Function ItemByReference(reference As Integer) As QaeLogItemViewModel
        Dim index = IndexOfReference(reference)
        Return If(index < 0, Nothing, Me(index))
    End Function

    ''' <summary>
    ''' Tells listeners the highlit item changed, also when only its contents did.
    ''' </summary>
    Public Sub TriggerHighlitItemChanged()
        OnPropertyChanged(New ComponentModel.PropertyChangedEventArgs(NameOf(HighlitItem)))
        RaiseEvent HighlitItemChanged(Me, HighlitItem)
    End Sub

    Protected Overrides Sub ClearItems()
        MyBase.ClearItems()
        _HighlitIndex = -1
    End Sub

End Class
