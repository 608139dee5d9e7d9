Imports GaldeLio.Directory6
Imports Xunit

Public Class DirectoryCategoryTests

    <Fact>
    Public Sub Categories_AreBuiltIntoATreeFromTheirTable()
        Using table As New DataTable
            table.Columns.Add("Reference", GetType(Integer))
            table.Columns.Add("ParentReference", GetType(Integer))
            table.Columns.Add("SortKey", GetType(Integer))
            table.Columns.Add("Description", GetType(String))
            ' A row that is its own parent (the stored root) is not repeated under itself.
            table.Rows.Add(0, 0, 0, "Root")
            table.Rows.Add(1, 0, 2, "General")
            table.Rows.Add(2, 0, DBNull.Value, "Suppliers")
            table.Rows.Add(3, 2, 1, "Music")
            table.Rows.Add(4, 3, 1, "Labels")

            Dim root As New Category With {.Reference = 0, .Description = DirectoryDatabase.ROOT_CATEGORY_DESC}
            DirectoryMethods.FillDirectoryCategoriesFromDataTable(table, root, 0)

            Assert.Equal({"General", "Suppliers"}, root.Categories.Select(Function(c) c.Description))
            Dim suppliers = root.Categories(1)
            Assert.Equal(0, suppliers.SortKey)
            Assert.Equal(3, suppliers.Categories.Single.Reference)
            Assert.Equal(2, suppliers.Categories.Single.ParentReference)
            Assert.Equal({2, 3, 4}, suppliers.GetSelfAndChildren().Select(Function(c) c.Reference))
        End Using
    End Sub

End Class

Public Class DirectoryPermissionTests

    Private Enum RoleEnum
        Producer = 1
        Presenter = 2
    End Enum

    <Fact>
    Public Sub Permissions_KeepOnlyValuesThatDifferFromTheirDefault()
        Dim permissions As New PermissionsList

        permissions.SetPermissionData(2001, 5, True, True)
        Assert.Empty(permissions.Items)

        permissions.SetPermissionData(2001, 5, False, True)
        permissions.SetPermissionData(2001, 6, RoleEnum.Presenter, RoleEnum.Producer)
        Assert.Equal("2", permissions.GetPermission(2001, 6).Data)
        Assert.False(permissions.GetPermissionData(2001, 5, True))
        Assert.Equal(RoleEnum.Presenter, permissions.GetPermissionData(2001, 6, RoleEnum.Producer))

        ' Going back to the default removes the stored value.
        permissions.SetPermissionData(2001, 5, True, True)
        Assert.Null(permissions.GetPermission(2001, 5))
        Assert.Single(permissions.Items)
    End Sub

    <Fact>
    Public Sub Permissions_ReadStoredTextOrFallBackToTheDefault()
        Dim permissions As New PermissionsList
        permissions.Items.Add(New Permission(3, 2004, 1, "1", True))
        permissions.Items.Add(New Permission(3, 2004, 2, "yes", True))
        permissions.Items.Add(New Permission(3, 2004, 3, "", True))

        Assert.True(permissions.GetPermissionData(2004, 1, False))
        Assert.True(permissions.GetPermissionData(2004, 2, True))
        Assert.Equal(42, permissions.GetPermissionData(2004, 3, 42))
        Assert.Equal(5, permissions.GetPermissionData(2004, 9, 5))
        ' The same id in another area is another permission.
        Assert.False(permissions.GetPermissionData(2005, 1, False))
    End Sub

    <Fact>
    Public Sub DirectoryRights_AreStoredAndReadBackThroughThePermissions()
        Dim rights As New DirectoryPermissions With {.CanEditUsers = True, .CanEditContacts = False}
        Dim permissions As New PermissionsList

        rights.SyncToPermissions(permissions)
        Dim readBack As New DirectoryPermissions
        readBack.SyncFromPermissions(permissions)

        Assert.Equal(2, permissions.Items.Count)
        Assert.True(readBack.CanEditUsers)
        Assert.False(readBack.CanEditContacts)
        Assert.False(readBack.CanEditDirectorySettings)
    End Sub

End Class

Public Class DirectoryEventContextTests

    <Fact>
    Public Sub TaskScope_FlowsIntoAwaitedWorkAndRestoresTheOuterScope()
        Assert.False(EventHistoryContextAccessor.HasCurrent())

        Using EventHistoryContextAccessor.BeginScope(1, "Nightly import", 100)
            Dim inner = EventHistoryContextAccessor.BeginScope(2, "Log merge")
            Assert.Equal(2, Task.Run(Function() EventHistoryContextAccessor.GetCurrentTaskId()).Result)
            Assert.Null(EventHistoryContextAccessor.GetCurrentRunId())
            inner.Dispose()
            inner.Dispose()

            Assert.Equal(1, EventHistoryContextAccessor.GetCurrentTaskId())
            Assert.Equal(100, EventHistoryContextAccessor.GetCurrentRunId())
        End Using

        Assert.False(EventHistoryContextAccessor.HasCurrent())
    End Sub

    <Fact>
    Public Sub TaskItems_AreFoundWithoutCaseOnlyAsTheirOwnType()
        Dim context As New EventHistoryContext(3, "Export")
        context.SetItem("Station", 12)
        Dim number As Integer
        Dim text As String = Nothing

        Assert.True(context.TryGetItem("STATION", number))
        Assert.Equal(12, number)
        Assert.False(context.TryGetItem("station", text))
        Assert.Null(text)
        Assert.False(context.TryGetItem("missing", number))
        Assert.Equal(context.GenerateRunId(), context.RunId)
    End Sub

End Class

Public Class DirectoryCurrentUserTests

    Private Class ProgramUser
        Inherits Contact
        Public Property StationId As Integer = 4
    End Class

    <Fact>
    Public Sub CurrentUser_IsCopiedIntoTheProgramsOwnUserClass()
        Dim user As New Contact With {.Reference = 9, .Name = "Ann Smith", .LoginName = "ann", .IsSystemAccount = True,
                                      .AccessEndUtc = #2030-01-01#}
        user.PermissionsCollection.SetPermissionData(201, 3, True, False)
        Dim target As New ProgramUser

        user.CloneInto(target)

        Assert.Equal(9, target.Reference)
        Assert.Equal("ann", target.LoginName)
        Assert.Equal(user.GUID, target.GUID)
        Assert.True(target.IsSystemAccount)
        Assert.Equal(Of Date?)(#2030-01-01#, target.AccessEndUtc)
        Assert.Same(user.PermissionsCollection, target.PermissionsCollection)
        Assert.Equal(4, target.StationId)
    End Sub

End Class
