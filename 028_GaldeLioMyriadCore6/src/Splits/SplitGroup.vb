' Holds a split group's settings: id, title, sweeper flag, media id, and three lengths that start
' at -1 second to mean unset. EffectiveLength picks the priority length when it is set, or else
' the longest length. HasValues reports whether any setting other than the id differs from its
' default.
Namespace Splits
    Public Class SplitGroup
        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal id As Integer)
            MyBase.New()

            Me.GroupId = id
        End Sub

        Public Property GroupId As Integer
        Public Property GroupTitle As String = ""
        ''' <summary>The name a clock's split item gives the group (its ItemKey): the title.</summary>
        Public ReadOnly Property GroupName As String
            Get
                Return GroupTitle
            End Get
        End Property
        Public Property IsSweeper As Boolean = False
        Public Property MediaId As Integer = 0
        Public Property PriorityLength As TimeSpan = TimeSpan.FromSeconds(-1)
        Public Property ShortestLength As TimeSpan = TimeSpan.FromSeconds(-1)
        Public Property LongestLength As TimeSpan = TimeSpan.FromSeconds(-1)

        Public ReadOnly Property EffectiveLength As TimeSpan
            Get
                Return If(PriorityLength >= TimeSpan.Zero, PriorityLength, LongestLength)
            End Get
        End Property


        Public Function HasValues() As Boolean
            ' GroupTitle > "" uses VB string comparison, which treats Nothing as "", so a Nothing
            ' or empty title counts as no value. GroupId is not checked, so a group that has only
            ' an id returns False.
            Return (Me.GroupTitle > "") OrElse
                Me.IsSweeper OrElse
                (Me.MediaId <> 0) OrElse
                (Me.PriorityLength >= TimeSpan.Zero) OrElse
                (Me.ShortestLength >= TimeSpan.Zero) OrElse
                (Me.LongestLength >= TimeSpan.Zero)
        End Function

    End Class
End Namespace
