' Holds the positive and negative vote totals for one period, plus the per-bucket VotePoint list,
' and reports changes through the inherited NotifyPropertyChanged. TotalVotes, VoteScore and
' HighestVoteCount are computed on every read rather than stored. So the count setters must also
' announce TotalVotes and VoteScore, and the Points setter must announce HighestVoteCount.
Imports System.ComponentModel
Imports GaldeLio.Common6.TypeLibrary.Extensions

Namespace Research
''' <summary>
''' Represents the total number of votes accumulated for a given
''' point bucket period.
''' </summary>
''' <remarks></remarks>
Public Class VotePeriod
    Inherits ResearchCountBase



    Private _PositiveVotes As Integer
    Private _NegativeVotes As Integer
    Private _PointInterval As PointIntervalEnum

    Public Sub New()
        MyBase.New()
    End Sub

    Public Property PositiveVotes As Integer
        Get
            Return _PositiveVotes
        End Get
        Set(ByVal value As Integer)
            ' The equality guard means assigning the current value raises no notifications at all.
            If Not _PositiveVotes.Equals(value) Then
                _PositiveVotes = value

                NotifyPropertyChanged("PositiveVotes")
                ' The derived properties have no setters of their own, so this is the only place
                ' their change is signalled.
                NotifyPropertyChanged("TotalVotes")
                NotifyPropertyChanged("VoteScore")
            End If
        End Set
    End Property

    Public Property NegativeVotes As Integer
        Get
            Return _NegativeVotes
        End Get
        Set(ByVal value As Integer)
            If Not _NegativeVotes.Equals(value) Then
                _NegativeVotes = value

                NotifyPropertyChanged("NegativeVotes")
                NotifyPropertyChanged("TotalVotes")
                NotifyPropertyChanged("VoteScore")
            End If
        End Set
    End Property

    Public ReadOnly Property TotalVotes As Integer ' PositiveVotes + NegativeVotes
        Get
            Return PositiveVotes + NegativeVotes
        End Get
    End Property

    ''' <summary>
    ''' With 10 positive and 4 negative votes, VoteScore is 6 and TotalVotes is 14.
    ''' </summary>
    Public ReadOnly Property VoteScore As Integer
        Get
            Return PositiveVotes - NegativeVotes
        End Get
    End Property

    Public ReadOnly Property HighestVoteCount As Integer
        Get
            If Me.Points Is Nothing OrElse Me.Points.Count = 0 Then Return 0

            ' Takes the larger side of each bucket, then the largest across buckets: points (3
            ' positive, 5 negative) and (7, 1) give 7.
            Return Me.Points.Max(Function(p) Math.Max(p.PositiveVotes, p.NegativeVotes))
        End Get
    End Property

    Public Property PointInterval As PointIntervalEnum
        Get
            Return _PointInterval
        End Get
        Set(ByVal value As PointIntervalEnum)
            If Not _PointInterval.Equals(value) Then
                _PointInterval = value
                NotifyPropertyChanged("PointInterval")
            End If
        End Set
    End Property

    Private _Points As New List(Of VotePoint)
    Public Property Points As List(Of VotePoint)
        Get
            Return _Points
        End Get
        Set(value As List(Of VotePoint))
            ' List equality here is by reference, so reassigning the same list instance is
            ' ignored. A different list with identical contents still replaces it and notifies.
            If _Points Is Nothing OrElse Not _Points.Equals(value) Then
                _Points = value
                NotifyPropertyChanged("Points")
                NotifyPropertyChanged("HighestVoteCount")
            End If
        End Set
    End Property

End Class
End Namespace
