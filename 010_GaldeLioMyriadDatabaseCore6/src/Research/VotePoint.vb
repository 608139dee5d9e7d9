Imports GaldeLio.Common6.TypeLibrary.Extensions

Namespace Research
''' <summary>
''' Used to apply a tally of number of votes to a point date/time.
''' </summary>
''' <remarks></remarks>
Public Class VotePoint

    Public Property Caption As String
    Public Property BucketStart As Date
    Public Property PositiveVotes As Integer
    Public Property NegativeVotes As Integer

    ''' <summary>
    ''' Both tallies count by magnitude, so 3 positive and -2 negative give 5.
    ''' </summary>
    Public ReadOnly Property TotalVotes As Integer ' PositiveVotes + NegativeVotes
        Get
            Return Math.Abs(PositiveVotes) + Math.Abs(NegativeVotes)
        End Get
    End Property

    Public ReadOnly Property VoteScore As Integer
        Get
            ' Only the negative tally is taken by magnitude: 3 with 2 or with -2 both score 1.
            Return PositiveVotes - Math.Abs(NegativeVotes)
        End Get
    End Property
End Class
End Namespace
