' Opens the contact-collection window and supplies the handlers and callbacks that its contact
' editors use for permissions and allowed station hours. OpenUserManagementAsync subscribes the
' open and create handlers. Each handler builds a ContactWindow and passes
' EditContactsPermissionHandler and the three station-hours delegates into InitialiseAsync.
' Permission edits are made on copies that are written back only when the modal dialog is
' confirmed. The station-hours delegates read the shared MyriadDatabase field and replace one
' station's entries in the observable collection with the edited set.
Imports System.Collections.ObjectModel
Imports System.Windows
Imports GaldeLio.Common6
Imports GaldeLio.Directory6
Imports GaldeLio.Directory6.MyriadPlayoutSecurity
Imports GaldeLio.Directory6.UI.ContactCollectionUi
Imports GaldeLio.Directory6.UI.ContactsUi
Imports GaldeLio.Directory6.UI.SettingsUi
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI

Public Class UserManagement

    ''' <summary>
    ''' Read by all three station-hours delegates without a null check, so it must be assigned
    ''' before any contact editor calls them.
    ''' </summary>
    Public Shared MyriadDatabase As MyriadDatabase

#Region "Security Group"

    ''' <summary>
    ''' Runs synchronously despite its name. It returns False without showing anything when the view
    ''' model or its GroupPermissions is Nothing, and returns True only when the dialog is accepted.
    ''' </summary>
    Friend Shared Function EditSecurityGroupPermissionsAsync(sender As DirectorySettingsWindow, securityGroupVm As SecurityGroupViewModel) As Boolean
        If securityGroupVm?.GroupPermissions Is Nothing Then
            Return False
        End If

        ' The dialog edits these two copies, so cancelling leaves GroupPermissions unchanged.
        Dim directoryPermissions As New DirectoryPermissions
        directoryPermissions.SyncFromPermissions(securityGroupVm.GroupPermissions)
        Dim myriadPermissions As New MyriadPermissions
        myriadPermissions.SyncMyriadPermissionsFromPermissions(securityGroupVm?.GroupPermissions)

        'create edit permissions page
        Dim editPermissionsPage As New EditMyriadPermissionsWindow
        editPermissionsPage.DirectoryPermissions = directoryPermissions
        editPermissionsPage.MyriadPermissions = myriadPermissions
        editPermissionsPage.Owner = HelperWpf.FindParent(Of Window)(sender)
        ' Owned by and centred over the window that contains the sender.
        HelperWpf.CenterOverElement(editPermissionsPage, sender)

        If editPermissionsPage.ShowDialog() Then
            directoryPermissions.SyncToPermissions(securityGroupVm.GroupPermissions)
            myriadPermissions.SyncMyriadPermissionsToPermissions(securityGroupVm?.GroupPermissions)
            ' Marks the group as changed so the settings window can tell it needs saving.
            securityGroupVm.IsEdited = True

            Return True
        End If

        Return False
    End Function

#End Region
#Region "User Configuration"

    ''' <summary>
    ''' Async Sub event handler: the caller does not await it. Unlike OnOpenNewContact, it forces
    ''' AllowLogin to True on the contact, whether that contact is supplied or newly created.
    ''' </summary>
    Private Shared Async Sub OnCreateNewContact(sender As Object, e As DirectoryEventArgs)
        Dim contactWindow As New ContactWindow(My.Application.DirectoryDatabase)
        contactWindow.Owner = HelperWpf.FindParent(Of Window)(sender)
        ' Falls back to the main window when the sender is not inside a window.
        If contactWindow.Owner Is Nothing Then
            contactWindow.Owner = My.Application.MainWindow
        End If
        HelperWpf.CenterOverElement(contactWindow, sender)

        Dim contactItem = e.Contact
        If contactItem Is Nothing Then contactItem = New Contact
        contactItem.AllowLogin = True
        ' The two Nothing arguments leave those editor callbacks unset, and the same pattern is
        ' used in every handler.
        Await contactWindow.InitialiseAsync(contactItem, AddressOf EditContactsPermissionHandler, Nothing, Nothing, AddressOf PopulateAllowedStationHoursDelegate, AddressOf AddAllowedStationHoursDelegate, AddressOf EditAllowedStationHoursDelegate)
        contactWindow.Show()

        ' Only clears the local reference; the non-modal window stays open after Show.
        contactWindow = Nothing
    End Sub

    ''' <summary>
    ''' Same as OnCreateNewContact, except that the contact's AllowLogin value is left as supplied.
    ''' </summary>
    Private Shared Async Sub OnOpenNewContact(sender As Object, e As DirectoryEventArgs)
        Dim contactWindow As New ContactWindow(My.Application.DirectoryDatabase)
        contactWindow.Owner = HelperWpf.FindParent(Of Window)(sender)
        If contactWindow.Owner Is Nothing Then
            contactWindow.Owner = My.Application.MainWindow
        End If
        HelperWpf.CenterOverElement(contactWindow, sender)

        Dim contactItem = e.Contact
        If contactItem Is Nothing Then contactItem = New Contact
        Await contactWindow.InitialiseAsync(contactItem, AddressOf EditContactsPermissionHandler, Nothing, Nothing, AddressOf PopulateAllowedStationHoursDelegate, AddressOf AddAllowedStationHoursDelegate, AddressOf EditAllowedStationHoursDelegate)
        contactWindow.Show()

        contactWindow = Nothing
    End Sub

    Private Shared Async Sub OnOpenContact(sender As Object, e As DirectoryEventArgs)
        Dim contactWindow As New ContactWindow(My.Application.DirectoryDatabase)
        contactWindow.Owner = HelperWpf.FindParent(Of Window)(sender)
        If contactWindow.Owner Is Nothing Then
            contactWindow.Owner = My.Application.MainWindow
        End If
        ' Reloads the contact from the directory database by its reference instead of editing the
        ' event's instance. This requires e.Contact to be non-null. This window is not centred
        ' over the sender.
        Dim contactItem = Await My.Application.DirectoryDatabase.ReadContactAsync(e.Contact.Reference, False)
        Await contactWindow.InitialiseAsync(contactItem, AddressOf EditContactsPermissionHandler, Nothing, Nothing, AddressOf PopulateAllowedStationHoursDelegate, AddressOf AddAllowedStationHoursDelegate, AddressOf EditAllowedStationHoursDelegate)
        ' Any exception from Show is caught and discarded, so the async handler ends without
        ' raising it.
        Try
            contactWindow.Show()
        Catch ex As Exception
        End Try

        contactWindow = Nothing
    End Sub

    ''' <summary>
    ''' Same copy, edit and write-back flow as the security-group editor, but applied directly to
    ''' the contact's list, with no centring and no edited flag. The True or False result tells the
    ''' contact view whether anything changed.
    ''' </summary>
    Friend Shared Function EditContactsPermissionHandler(sender As ContactView, permissions As PermissionsList) As Boolean
        Dim directoryPermissions As New DirectoryPermissions
        directoryPermissions.SyncFromPermissions(permissions)
        Dim myriadPermissions As New MyriadPermissions
        myriadPermissions.SyncMyriadPermissionsFromPermissions(permissions)

        'create edit permissions page
        Dim editPermissionsPage As New EditMyriadPermissionsWindow
        editPermissionsPage.DirectoryPermissions = directoryPermissions
        editPermissionsPage.MyriadPermissions = myriadPermissions
        editPermissionsPage.Owner = HelperWpf.FindParent(Of Window)(sender)

        If editPermissionsPage.ShowDialog() Then
            directoryPermissions.SyncToPermissions(permissions)
            myriadPermissions.SyncMyriadPermissionsToPermissions(permissions)
            Return True
        Else
            Return False
        End If
    End Function

    Private Shared Function EditAllowedStationHoursDelegate(sender As ContactView, allowedStationHours As ObservableCollection(Of AllowedStationDisplayInfo), info As AllowedStationDisplayInfo) As Boolean
        Dim db = MyriadDatabase

        ' Deferred query that matches entries on both the exact DatabaseName and the StationId, so
        ' it is re-evaluated each time it is enumerated.
        Dim previousInfos = allowedStationHours.Where(Function(f) f.DatabaseName.Equals(info.DatabaseName) AndAlso f.StationId = info.StationId)
        Dim editStationHoursPage As New EditAllowedStationHoursWindow
        editStationHoursPage.Owner = System.Windows.Window.GetWindow(sender)
        editStationHoursPage.DatabaseName = info.DatabaseName
        editStationHoursPage.StationName = info.StationName
        editStationHoursPage.StationID = info.StationId

        ' The dialog receives a snapshot list rather than the live collection.
        editStationHoursPage.AllowedStationHours = previousInfos.ToList
        If Not editStationHoursPage.ShowDialog Then
            Return False
        End If

        Dim items = editStationHoursPage.AllowedStationHours
        If items Is Nothing Then
            Return False
        End If

        ' Remove previous hours
        For Each previousInfo In previousInfos.ToList
            allowedStationHours.Remove(previousInfo)
        Next previousInfo

        ' Add edited hours.
        info.AllowedDayHours.Clear()
        ' An empty result keeps the station listed as one placeholder entry with DayNumber 0 and
        ' no hours. Otherwise only entries with DayNumber above 0 are added; for example, if the
        ' dialog returns days 0, 2 and 5, two entries are added. The info object may itself have
        ' been among those removed.
        If items.Count = 0 Then
            info.DayNumber = 0
            allowedStationHours.Add(info)
        Else
            For Each item In items
                If item.DayNumber > 0 Then
                    allowedStationHours.Add(item)
                End If
            Next
        End If

        Return True
    End Function

    ''' <summary>
    ''' Adds hours for a newly chosen station in the current database and returns False if the
    ''' station picker or the hours dialog is cancelled or fails.
    ''' </summary>
    Private Shared Function AddAllowedStationHoursDelegate(sender As ContactView, allowedStationHours As ObservableCollection(Of AllowedStationDisplayInfo)) As Boolean
        Dim db = MyriadDatabase
        Dim myriadDb = db

        ' Select station.
        Dim newInfo As New AllowedStationDisplayInfo With {
            .DayNumber = 1
        }
        ' Upper-cased, so matching against existing entries below works only if those entries also
        ' use upper case.
        newInfo.DatabaseName = myriadDb.DatabaseDescription.DBName.ToUpper

        Try
            Dim stationID = SelectStationWindow.Show(Window.GetWindow(sender), db,,)
            ' A negative id means no station was chosen. An exception, such as the id not being in
            ' Stations, also returns False.
            If stationID < 0 Then Return False
            newInfo.StationId = stationID
            newInfo.StationName = myriadDb.Stations(stationID).StationName
        Catch ex As Exception
            Return False
        End Try

        ' Materialised once here, so the removal loop below can safely change the collection. If
        ' the station already had hours, they are opened for editing.
        Dim previousInfos = allowedStationHours.Where(Function(f) f.DatabaseName.Equals(newInfo.DatabaseName) AndAlso f.StationId = newInfo.StationId).ToList

        Dim editStationHoursPage As New EditAllowedStationHoursWindow
        editStationHoursPage.Owner = Window.GetWindow(sender)
        editStationHoursPage.DatabaseName = newInfo.DatabaseName
        editStationHoursPage.StationName = newInfo.StationName
        editStationHoursPage.StationID = newInfo.StationId

        editStationHoursPage.AllowedStationHours = previousInfos.ToList
        If Not editStationHoursPage.ShowDialog Then
            Return False
        End If

        Dim items = editStationHoursPage.AllowedStationHours
        If items Is Nothing Then
            Return False
        End If

        ' Remove previous hours
        For Each previousInfo In previousInfos
            allowedStationHours.Remove(previousInfo)
        Next

        ' Add edited hours.
        newInfo.AllowedDayHours.Clear()
        ' Same placeholder rule as in the edit delegate: no hours yields one DayNumber 0 entry,
        ' and otherwise only days above 0 are kept.
        If items.Count = 0 Then
            newInfo.DayNumber = 0
            allowedStationHours.Add(newInfo)
        Else
            For Each item In items
                If item.DayNumber > 0 Then
                    allowedStationHours.Add(item)
                End If
            Next
        End If

        Return True
    End Function

    ''' <summary>
    ''' Fills in display names in place. It compares database names case-insensitively through
    ''' ToUpper and skips entries for other databases or for station ids that are not in Stations,
    ''' leaving their names as they were.
    ''' </summary>
    Private Shared Sub PopulateAllowedStationHoursDelegate(sender As ContactView, items As List(Of AllowedStationDisplayInfo))
        If items Is Nothing Then Exit Sub

        Dim myriadDb = MyriadDatabase

        For Each info In items
            If info.DatabaseName.ToUpper.Equals(myriadDb.DatabaseName.ToUpper) AndAlso myriadDb.Stations.ContainsKey(info.StationId) Then
                info.StationName = myriadDb.Stations(info.StationId).StationName
            End If
        Next

        myriadDb = Nothing
    End Sub

#End Region
    ''' <summary>
    ''' The WaitCursor lasts through construction and initialisation. Double-click and OpenContact
    ''' both go to OnOpenContact. It returns the window already shown as non-modal.
    ''' </summary>
    Friend Shared Async Function OpenUserManagementAsync(parentWindow As Window) As Task(Of ContactCollectionWindow)
        Using New WaitCursor
            Dim contactCollectionWindow As New ContactCollectionWindow(My.Application.DirectoryDatabase) With {
                .Owner = parentWindow
            }
            AddHandler contactCollectionWindow.ContactDoubleClicked, AddressOf OnOpenContact
            AddHandler contactCollectionWindow.OnCreateNewContact, AddressOf OnCreateNewContact
            AddHandler contactCollectionWindow.OpenContact, AddressOf OnOpenContact
            AddHandler contactCollectionWindow.OpenNewContact, AddressOf OnOpenNewContact
            Await contactCollectionWindow.InitialiseAsync
            contactCollectionWindow.Show()

            Return contactCollectionWindow
        End Using
    End Function
End Class
