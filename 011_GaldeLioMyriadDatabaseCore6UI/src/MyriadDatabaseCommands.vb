Imports System.Windows.Input

''' <summary>
''' The media views' routed commands. NavigateToMediaCommand moves to one of a media list's items;
''' its parameter (MyriadDatabaseCommandParameters) says which.
''' </summary>
Public NotInheritable Class MyriadDatabaseCommands

    Private Sub New()
    End Sub

    Public Shared ReadOnly Property NavigateToMediaCommand As New RoutedUICommand("Go to media", NameOf(NavigateToMediaCommand), GetType(MyriadDatabaseCommands))

End Class

''' <summary>
''' The parameters of NavigateToMediaCommand, and the captions of the buttons that give them: the
''' list's item that plays now, the next, previous, first, last or a random one.
''' </summary>
Public NotInheritable Class MyriadDatabaseCommandParameters

    Private Sub New()
    End Sub

    Public Const NowCommandParameter As String = "Now"
    Public Const NextCommandParameter As String = "Next"
    Public Const PrevCommandParameter As String = "Prev"
    Public Const FirstCommandParameter As String = "First"
    Public Const LastCommandParameter As String = "Last"
    Public Const RandomCommandParameter As String = "Random"

    Public Const NowCommandText As String = "Now"
    Public Const NextCommandText As String = "Next"
    Public Const PrevCommandText As String = "Previous"
    Public Const FirstCommandText As String = "First"
    Public Const LastCommandText As String = "Last"
    Public Const RandomCommandText As String = "Random"

    ''' <summary>
    ''' The index of the item the parameter names, in a list of count items whose current item is at
    ''' current; -1 for an empty list or an unknown parameter.
    ''' </summary>
    Public Shared Function GetTargetIndex(parameter As String, current As Integer, count As Integer, random As Random) As Integer
        If count <= 0 Then Return -1
        Dim now As Integer = Math.Min(Math.Max(current, 0), count - 1)
        Select Case parameter
            Case NowCommandParameter : Return now
            Case NextCommandParameter : Return (now + 1) Mod count
            Case PrevCommandParameter : Return (now - 1 + count) Mod count
            Case FirstCommandParameter : Return 0
            Case LastCommandParameter : Return count - 1
            Case RandomCommandParameter : Return random.Next(count)
            Case Else : Return -1
        End Select
    End Function

End Class
