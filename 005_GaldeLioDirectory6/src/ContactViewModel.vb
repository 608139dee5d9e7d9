Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports GaldeLio.Directory6.MyriadPlayoutSecurity

''' <summary>
''' A station a user may edit, and the hours of one day (DayNumber 1 = Monday; 0 = no day).
''' </summary>
Public Class AllowedStationDisplayInfo
    Public Property DatabaseName As String = ""
    Public Property StationId As Integer
    Public Property StationName As String = ""
    Public Property DayNumber As Integer
    Public Property AllowedDayHours As New List(Of AllowedStationHoursInfo)

    Public ReadOnly Property HoursText As String
        Get
            Return String.Join(", ", AllowedDayHours.Select(Function(h) $"{h.StartHour:00}-{h.EndHour:00}"))
        End Get
    End Property
End Class

''' <summary>
''' A contact being shown or edited: its category, security group and allowed station hours.
''' </summary>
Public Class ContactViewModel
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Public Event ContactPropertyChanged(sender As ContactViewModel, e As PropertyChangedEventArgs)

    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Public Sub New(contact As Contact)
        Me.Contact = contact
    End Sub

    Public Property DirectoryDatabase As DirectoryDatabase

    Private WithEvents _Contact As Contact
    Public Property Contact As Contact
        Get
            Return _Contact
        End Get
        Set(value As Contact)
            _Contact = value
            _AllowedStationHours = GetAllowedStationHours(value?.PermissionsCollection)
            NotifyPropertyChanged(Nothing)
        End Set
    End Property

    Private Sub _Contact_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _Contact.PropertyChanged
        RaiseEvent ContactPropertyChanged(Me, e)
    End Sub

    Private _ContactCategories As New List(Of BrComboBoxItem)
    Public Property ContactCategories As List(Of BrComboBoxItem)
        Get
            Return _ContactCategories
        End Get
        Set(value As List(Of BrComboBoxItem))
            _ContactCategories = value
            NotifyPropertyChanged(NameOf(ContactCategories))
        End Set
    End Property

    Public Property SelectedContactCategory As BrComboBoxItem
        Get
            Return _ContactCategories?.FirstOrDefault(Function(c) c.Key = _Contact?.Category)
        End Get
        Set(value As BrComboBoxItem)
            If value Is Nothing OrElse _Contact Is Nothing Then Exit Property
            _Contact.Category = value.Key
            _Contact.IsEdited = True
            NotifyPropertyChanged(NameOf(SelectedContactCategory))
        End Set
    End Property

    ''' <summary>
    ''' Adds a category and those below it to a pick list, indented by depth.
    ''' </summary>
    Public Sub AddCategoryToList(list As List(Of BrComboBoxItem), category As Category, Optional indentLevel As Integer = 0)
        list.Add(New BrComboBoxItem With {.Key = category.Reference, .Value = category.Description, .IndentLevel = indentLevel})
        For Each child In category.Categories
            AddCategoryToList(list, child, indentLevel + 1)
        Next
    End Sub

    Private _SecurityGroups As New List(Of SecurityGroup)
    Public Property SecurityGroups As List(Of SecurityGroup)
        Get
            Return _SecurityGroups
        End Get
        Set(value As List(Of SecurityGroup))
            _SecurityGroups = value
            NotifyPropertyChanged(NameOf(SecurityGroups))
            NotifyPropertyChanged(NameOf(SecurityGroup))
        End Set
    End Property

    Public Property SecurityGroup As SecurityGroup
        Get
            Return _SecurityGroups?.FirstOrDefault(Function(g) g.Reference = _Contact?.SecurityGroup)
        End Get
        Set(value As SecurityGroup)
            If value Is Nothing OrElse _Contact Is Nothing Then Exit Property
            _Contact.SecurityGroup = value.Reference
            _Contact.IsEdited = True
            NotifyPropertyChanged(NameOf(SecurityGroup))
        End Set
    End Property

    Public Property PermissionsCollection As PermissionsList
        Get
            Return _Contact?.PermissionsCollection
        End Get
        Set(value As PermissionsList)
            If _Contact Is Nothing Then Exit Property
            _Contact.PermissionsCollection = value
            _Contact.DirectoryPermissions.SyncFromPermissions(value)
            AllowedStationHours = GetAllowedStationHours(value)
            _Contact.IsEdited = True
            NotifyPropertyChanged(NameOf(PermissionsCollection))
        End Set
    End Property

    Private _AllowedStationHours As New ObservableCollection(Of AllowedStationDisplayInfo)
    Public Property AllowedStationHours As ObservableCollection(Of AllowedStationDisplayInfo)
        Get
            Return _AllowedStationHours
        End Get
        Set(value As ObservableCollection(Of AllowedStationDisplayInfo))
            _AllowedStationHours = value
            NotifyPropertyChanged(NameOf(AllowedStationHours))
        End Set
    End Property

    ''' <summary>
    ''' Writes the allowed station hours back into the contact's permissions (log area, id 202), as JSON.
    ''' </summary>
    Public Sub UpdateAllowedStationHours()
        If _Contact Is Nothing Then Exit Sub
        Dim hours As New Dictionary(Of String, Dictionary(Of Integer, Dictionary(Of Integer, List(Of AllowedStationHoursInfo))))
        For Each info In If(_AllowedStationHours, New ObservableCollection(Of AllowedStationDisplayInfo))
            Dim key = info.DatabaseName.ToUpper
            If Not hours.ContainsKey(key) Then hours(key) = New Dictionary(Of Integer, Dictionary(Of Integer, List(Of AllowedStationHoursInfo)))
            If Not hours(key).ContainsKey(info.StationId) Then hours(key)(info.StationId) = New Dictionary(Of Integer, List(Of AllowedStationHoursInfo))
            If info.DayNumber > 0 Then hours(key)(info.StationId)(info.DayNumber) = info.AllowedDayHours.ToList
        Next
        If _Contact.PermissionsCollection Is Nothing Then _Contact.PermissionsCollection = New PermissionsList
        _Contact.PermissionsCollection.SetPermissionData(PermissionId.ModifyProgrammes, DirectoryShared.MyriadPlayoutPermissionsEnum.AllowedStationHours,
                                                         If(hours.Count = 0, "", Newtonsoft.Json.JsonConvert.SerializeObject(hours)), "")
    End Sub

    ''' <summary>
    ''' One entry per database, station and day of the stored allowed hours; a station without days gets DayNumber 0.
    ''' </summary>
    Public Shared Function GetAllowedStationHours(permissions As PermissionsList) As ObservableCollection(Of AllowedStationDisplayInfo)
        Dim result As New ObservableCollection(Of AllowedStationDisplayInfo)
        Dim hours = SecurityMethods.GetAllowedHoursFromPermissions(permissions)
        If hours Is Nothing Then Return result
        For Each database In hours
            For Each station In database.Value
                If station.Value.Count = 0 Then
                    result.Add(New AllowedStationDisplayInfo With {.DatabaseName = database.Key, .StationId = station.Key})
                End If
                For Each dayHours In station.Value.OrderBy(Function(d) d.Key)
                    result.Add(New AllowedStationDisplayInfo With {.DatabaseName = database.Key, .StationId = station.Key, .DayNumber = dayHours.Key, .AllowedDayHours = dayHours.Value})
                Next
            Next
        Next
        Return result
    End Function

End Class
