Imports GaldeLio.Common6
Imports System.ComponentModel
Imports System.Windows

Namespace SecurityUi
    ''' <summary>
    ''' The security tokens of a user: issue a new one, revoke or delete the selected one.
    ''' </summary>
    Partial Public Class ManageUserSecurityTokensView
        Implements INotifyPropertyChanged

        ''' <summary>How long a token issued here stays valid.</summary>
        Private Shared ReadOnly TOKEN_VALIDITY As TimeSpan = TimeSpan.FromDays(365)

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Public Property DirectoryDatabase As DirectoryDatabase

        Private _User As Contact
        Private _Tokens As New List(Of UserSecurityToken)
        Public ReadOnly Property Tokens As List(Of UserSecurityToken)
            Get
                Return _Tokens
            End Get
        End Property

        Public Async Function SetUserAsync(user As Contact) As Task
            _User = user
            Await RefreshAsync()
        End Function

        Private Async Function RefreshAsync() As Task
            Dim result As New List(Of UserSecurityToken)
            If DirectoryDatabase IsNot Nothing AndAlso _User IsNot Nothing AndAlso _User.Reference > 0 Then
                Dim read = Await DirectoryDatabase.ReadUserSecurityTokensAsync(_User.GUID)
                If read?.Result IsNot Nothing Then result = read.Result
            End If
            _Tokens = result
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(NameOf(Tokens)))
        End Function

        Private ReadOnly Property IssuedBy As String
            Get
                Return If(DirectoryDatabase?.CurrentUser?.LoginName, Environment.UserName)
            End Get
        End Property

        Private Async Sub IssueButton_Click(sender As Object, e As RoutedEventArgs) Handles IssueButton.Click
            If DirectoryDatabase Is Nothing OrElse _User Is Nothing OrElse _User.Reference <= 0 Then Exit Sub
            Dim result = Await DirectoryDatabase.IssueUserSecurityTokenAsync(New IssueUserSecurityTokenParams(_User.GUID, Nothing, DirectoryDatabase.UserSecurityTokenTypeEnum.Standard, TOKEN_VALIDITY, IssuedBy))
            ShowFailure(result)
            Await RefreshAsync()
        End Sub

        Private Async Sub RevokeButton_Click(sender As Object, e As RoutedEventArgs) Handles RevokeButton.Click
            Dim token = TryCast(TokensList.SelectedItem, UserSecurityToken)
            If token Is Nothing OrElse DirectoryDatabase Is Nothing Then Exit Sub
            ShowFailure(Await DirectoryDatabase.RevokeUserSecurityTokenAsync(New RevokeTokenParams(token.Token, IssuedBy)))
            Await RefreshAsync()
        End Sub

        Private Async Sub DeleteButton_Click(sender As Object, e As RoutedEventArgs) Handles DeleteButton.Click
            Dim token = TryCast(TokensList.SelectedItem, UserSecurityToken)
            If token Is Nothing OrElse DirectoryDatabase Is Nothing Then Exit Sub
            ShowFailure(Await DirectoryDatabase.DeleteUserSecurityTokenAsync(New DeleteTokenParams(token.Token, IssuedBy)))
            Await RefreshAsync()
        End Sub

        Private Shared Sub ShowFailure(result As ResultBase)
            Dim message = result?.FailOrExceptionMessage()
            If message > "" Then MessageBox.Show(message, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Sub
    End Class
End Namespace
