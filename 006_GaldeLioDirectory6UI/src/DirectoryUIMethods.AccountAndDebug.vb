Imports System.Windows
Imports GaldeLio.Directory6.UI.SecurityUi

Partial Public Class DirectoryUIMethods

    ''' <summary>
    ''' Shows the current user's account window: change of password, one-time PIN and security tokens.
    ''' </summary>
    Public Shared Async Function ShowManageMyAccountAsync(directoryDb As DirectoryDatabase, owner As Window) As Task
        If directoryDb?.CurrentUser Is Nothing Then Exit Function
        Dim user = If(Await directoryDb.ReadContactAsync(directoryDb.CurrentUser.Reference, True), directoryDb.CurrentUser)
        Dim window As New ManageMyAccountWindow(directoryDb, user)
        If owner IsNot Nothing AndAlso owner.IsLoaded Then window.Owner = owner
        window.ShowDialog()
    End Function

    Public Shared Sub SetDebugMode(config As DebugConfig)
        If config Is Nothing Then Exit Sub
        ___BRDebug.InitDebug(config, True)
        ___BRDebug.Append("Directory UI Initialised", DebugMode.Directory, DebugIndent.None)
    End Sub

End Class
