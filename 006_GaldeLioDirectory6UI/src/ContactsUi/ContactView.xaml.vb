Imports System.Collections.ObjectModel
Imports Telerik.Windows.Controls.GridView
Imports System.ComponentModel
Imports System.Collections.Generic
Imports System.Text
Imports System.Windows
Imports GaldeLio.Directory6
Imports System.Windows.Controls
Imports GaldeLio.Directory6.MyriadPlayoutSecurity
Imports GaldeLio.Directory6.UI.SecurityUi
Imports GaldeLio.Common6.UI
Imports GaldeLio.Directory6.My.Resources
Imports Prism.Commands

Namespace ContactsUi

Partial Public Class ContactView
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Code-behind for a WPF contact editor. It wraps a ContactViewModel, exposes DelegateCommands
    ''' for XAML to bind, and leaves the dialogs for voice settings, permissions and allowed station
    ''' hours to delegate properties that the host assigns. Assigning ViewModel runs the populate
    ''' delegates, moves the tab selection if needed and passes the contact to SecurityTokensView,
    ''' so the host should set those delegates before it assigns a ViewModel. Most commands change
    ''' ViewModel.Contact in memory and set IsEdited. Clearing the OTP key and creating a category
    ''' instead write straight to DirectoryDatabase.
    ''' </summary>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Raises PropertyChanged for the given name. Every delegate setter and the
    ''' UseSecurityGroupDefaults setter call it, and only when their value actually changes.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub


    Public Event ContactNameChanged(sender As Object, e As EventArgs)
    Public Event LoginNameChanged(sender As Object, e As EventArgs)
    Public Event ContactEdited(sender As Object, e As EventArgs)


    Public Event BeforeSendEmail(sender As Object, e As EventArgs)
    Public Event BeforeLaunchWebsite(sender As Object, e As EventArgs)
    Public Event BeforeConfigurePermissions(sender As Object, e As EventArgs)
    Public Event BeforeSaveSecurityGroupPermissions(sender As Object, e As EventArgs)
    ''' <summary>
    ''' Raised from TabControl_SelectionChanged on every tab change, with no details of which tab
    ''' was chosen.
    ''' </summary>
    Public Event TabSelected(sender As Object, e As EventArgs)


    ''' <summary>
    ''' Declared WithEvents, so reassigning the field detaches the Handles clause from the old view
    ''' model and attaches it to the new one.
    ''' </summary>
    Private WithEvents _ViewModel As ContactViewModel
    Public Property ViewModel As ContactViewModel
        Get
            Return _ViewModel
        End Get
        Set(value As ContactViewModel)
            ' The view model is replaced only when it differs by Equals; assigning the same
            ' instance again does nothing. The value should not be Nothing, because
            ' AllowedStationHours is read from it without a check.
            If _ViewModel Is Nothing OrElse Not _ViewModel.Equals(value) Then
                _ViewModel = value
                RaiseAllDelegateCommandCanExecutes(Me)
                PopulateViewModelDelegate?.Invoke(Me, _ViewModel)
                ' ToList passes the delegate a separate List copy of the observable collection,
                ' not the live collection.
                PopulateAllowedStationHoursDelegate?.Invoke(Me, _ViewModel.AllowedStationHours.ToList)
                If _ViewModel.Contact IsNot Nothing Then
                    ' Uses the same rule as AllowLoginCheckBox_Unchecked: when login is not
                    ' allowed, the details tab is selected unless the details or notes tab is
                    ' already showing.
                    If Not _ViewModel.Contact.AllowLogin AndAlso Not ContactDetailsTabItem.IsSelected AndAlso Not NotesTabItem.IsSelected Then
                        ContactDetailsTabItem.IsSelected = True
                    End If
                    ' The database is assigned before SetUserAsync so the tokens view has it when
                    ' it loads the user. The call is not awaited, so the setter returns before
                    ' loading finishes.
                    SecurityTokensView.DirectoryDatabase = _ViewModel.DirectoryDatabase
                    SecurityTokensView.SetUserAsync(_ViewModel.Contact)
                End If
                NotifyPropertyChanged("ViewModel")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Maps contact property names to the commands whose enabled state depends on them. For
    ''' example, Reference feeds CanPrint and UseSecurityGroupDefaults feeds CanEditPermissions.
    ''' </summary>
    Private Sub _ViewModel_ContactPropertyChanged(sender As ContactViewModel, e As PropertyChangedEventArgs) Handles _ViewModel.ContactPropertyChanged
        Select Case e.PropertyName
            Case "Reference"
                PrintContactCommand.RaiseCanExecuteChanged()

            Case "UseSecurityGroupDefaults"
                EditPermissionsCommand.RaiseCanExecuteChanged()

            Case "StreamUrl"
                OpenStreamCommand.RaiseCanExecuteChanged()

        End Select


    End Sub


    ''' <summary>
    ''' Host callback that fills the view from the view model. It runs on every ViewModel assignment
    ''' and again after an accepted voice settings edit.
    ''' </summary>
    Public Delegate Sub PopulateViewModelMethod(sender As ContactView, viewModel As ContactViewModel)
    Public Property PopulateViewModelDelegate As PopulateViewModelMethod
        Get
            Return _PopulateViewModelDelegate
        End Get
        Set(value As PopulateViewModelMethod)
            ' Same guard in every delegate setter: a new value is stored and announced. Setting
            ' Nothing while the field is already Nothing still raises a notification, because the
            ' first test passes.
            If _PopulateViewModelDelegate Is Nothing OrElse Not _PopulateViewModelDelegate.Equals(value) Then
                _PopulateViewModelDelegate = value
                NotifyPropertyChanged("PopulateViewModelDelegate")
            End If
        End Set
    End Property
    Private _PopulateViewModelDelegate As PopulateViewModelMethod

    ''' <summary>
    ''' Host callback that shows voice settings for the contact. It returns True when the user
    ''' accepted the changes.
    ''' </summary>
    Public Delegate Function EditVoiceSettingsFunction(sender As ContactView, viewModel As ContactViewModel) As Boolean

    Public Property EditVoiceSettingsDelegate As EditVoiceSettingsFunction
        Get
            Return _EditVoiceSettingsDelegate
        End Get
        Set(value As EditVoiceSettingsFunction)
            If _EditVoiceSettingsDelegate Is Nothing OrElse Not _EditVoiceSettingsDelegate.Equals(value) Then
                _EditVoiceSettingsDelegate = value
                NotifyPropertyChanged("EditVoiceSettingsDelegate")
            End If
        End Set
    End Property
    Private _EditVoiceSettingsDelegate As EditVoiceSettingsFunction

    ''' <summary>
    ''' Has no CanExecute, so it stays enabled. When no delegate is set it does nothing.
    ''' </summary>
    Public ReadOnly Property EditVoiceSettingsCommand As New DelegateCommand(AddressOf EditVoiceSettings)

    ''' <summary>
    ''' Repopulates the view only when the host delegate exists and reports acceptance. A cancelled
    ''' edit leaves the view as it was.
    ''' </summary>
    Private Sub EditVoiceSettings()
        If EditVoiceSettingsDelegate IsNot Nothing AndAlso EditVoiceSettingsDelegate.Invoke(Me, ViewModel) Then
            PopulateViewModelDelegate?.Invoke(Me, ViewModel)
        End If


    End Sub


    ''' <summary>
    ''' Returns True when no contact is loaded. That makes CanEditPermissions False, so permission
    ''' editing is disabled until a contact exists.
    ''' </summary>
    Public Property UseSecurityGroupDefaults As Boolean
        Get
            If _ViewModel?.Contact Is Nothing Then
                Return True
            Else
                Return _ViewModel.Contact.UseSecurityGroupDefaults
            End If


        End Get
        Set(value As Boolean)
            ' The setter is ignored when no contact is loaded. Otherwise it writes through to the
            ' contact and refreshes EditPermissionsCommand, but only when the value changes.
            If _ViewModel?.Contact Is Nothing = False Then
                If Not _ViewModel.Contact.UseSecurityGroupDefaults.Equals(value) Then
                    _ViewModel.Contact.UseSecurityGroupDefaults = value
                    NotifyPropertyChanged("UseSecurityGroupDefaults")
                    EditPermissionsCommand.RaiseCanExecuteChanged()
                End If
            End If
        End Set
    End Property


    Private Sub TabControl_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        RaiseEvent TabSelected(Me, EventArgs.Empty)

    End Sub

    Private Sub ContactView_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        ' WPF elements default to en-US for binding formats. Setting Language from the thread
        ' culture makes dates and numbers in bindings follow the user's regional settings.
        Language = System.Windows.Markup.XmlLanguage.GetLanguage(System.Threading.Thread.CurrentThread.CurrentCulture.Name)

    End Sub


    Public Property EditPermissionsCommand As DelegateCommand = New DelegateCommand(AddressOf EditPermissions, AddressOf CanEditPermissions)

    ''' <summary>
    ''' Custom permissions can be edited only when the contact does not use its security group's
    ''' defaults.
    ''' </summary>
    Private Function CanEditPermissions() As Boolean
        Return UseSecurityGroupDefaults = False
    End Function

    ''' <summary>
    ''' Copies DirectoryPermissions into PermissionsCollection so the host dialog starts from the
    ''' current state. The result is copied back and the contact marked edited only when the
    ''' delegate returns True.
    ''' </summary>
    Private Sub EditPermissions()
        If EditPermissionsDelegate IsNot Nothing Then

            ViewModel.Contact.DirectoryPermissions.SyncToPermissions(ViewModel.Contact.PermissionsCollection)
            If EditPermissionsDelegate.Invoke(Me, ViewModel.Contact.PermissionsCollection) Then
                ViewModel.Contact.DirectoryPermissions.SyncFromPermissions(ViewModel.Contact.PermissionsCollection)
                ViewModel.Contact.IsEdited = True
            End If

        End If

    End Sub


    ''' <summary>
    ''' Host callback that edits the permissions list in place. It returns True to accept the edit.
    ''' </summary>
    Public Delegate Function EditPermissionFunction(sender As ContactView, permissions As PermissionsList) As Boolean
    Public Property EditPermissionsDelegate As EditPermissionFunction
        Get
            Return _EditPermissionsDelegate
        End Get
        Set(value As EditPermissionFunction)
            If _EditPermissionsDelegate Is Nothing OrElse Not _EditPermissionsDelegate.Equals(value) Then
                _EditPermissionsDelegate = value
                NotifyPropertyChanged("EditPermissionsDelegate")
            End If
        End Set
    End Property
    Private _EditPermissionsDelegate As EditPermissionFunction


    Public ReadOnly Property OpenStreamCommand As New DelegateCommand(Of String)(AddressOf OpenStream)
    Private Sub OpenStream(item As String)
        If String.IsNullOrWhiteSpace(item) Then
            MessageBox.Show(Directory6.My.Resources.DirectoryStringResources.MustEnterStreamForContactWarningText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
        ElseIf item.StartsWith("http://", StringComparison.InvariantCultureIgnoreCase) OrElse item.StartsWith("https://", StringComparison.InvariantCultureIgnoreCase) Then
            System.Diagnostics.Process.Start(item)
        Else
            MessageBox.Show(Directory6.My.Resources.DirectoryStringResources.StreamUrlMustBeHttpOrHttpsText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End If
    End Sub

    Public ReadOnly Property OpenMixcloudCommand As New DelegateCommand(Of String)(AddressOf OpenMixcloud)
    ''' <summary>
    ''' The account name goes into the Mixcloud URL path exactly as typed. Any exception from
    ''' launching it is caught and ignored.
    ''' </summary>
    Private Sub OpenMixcloud(item As String)
        If String.IsNullOrWhiteSpace(item) Then
            MessageBox.Show(Directory6.My.Resources.DirectoryStringResources.MustEnterMixcloudAccountNameWarningText,
                GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
        Else
            Try
                System.Diagnostics.Process.Start($"https://www.mixcloud.com/{item}/")
            Catch ex As Exception

            End Try
        End If
    End Sub

    Public Property CreateCategoryCommand As New DelegateCommand(AddressOf CreateCategoryAsync)
    ''' <summary>
    ''' Prompts for a description of up to 250 characters, writes the new category, then reloads all
    ''' categories and selects the new one.
    ''' </summary>
    Private Async Sub CreateCategoryAsync()
        Dim GI As New GoodInputbox With {
            .Parameters = New GoodInputBoxParams(GoodInputBoxParams.ValidCharsEnum.Any, 250),
            .Title = GetApplicationTitle(),
            .PromptText = Directory6.My.Resources.DirectoryStringResources.NewCategoryPromptText
            }

        ' Leaves without any database work if the prompt is cancelled.
        If Not GI.ShowDialog() Then Exit Sub

        Dim ParentRef As Integer
        If ViewModel.SelectedContactCategory IsNot Nothing Then
            ParentRef = _ViewModel.SelectedContactCategory.Key
        End If
        ' The parent reference is never below 1. With no selected category, ParentRef stays 0 and
        ' becomes 1; a selected Key of 5 stays 5.
        If ParentRef <= 1 Then
            ParentRef = 1
        End If
        ' The indent level is one deeper than the selected category's, or 1 when nothing is
        ' selected. For example, a selected category at level 2 gives 3.
        Dim NewCat As New Category With {.Description = GI.AnswerText, .ParentReference = ParentRef, .IndentLevel = If(_ViewModel.SelectedContactCategory?.IndentLevel, 0) + 1}
        Try
            NewCat = Await _ViewModel.DirectoryDatabase.WriteContactCategoryAsync(NewCat, False)
        Catch ex As Exception
            ' A failed write is reported, but the categories are still re-read below, so the combo
            ' reflects whatever the database holds.
            ReportError(String.Format(Directory6.My.Resources.DirectoryStringResources.CreatingTheNewCategoryErrorText, NewCat.Description), ex, False)
        End Try
        Dim CatList As List(Of Category) = Await _ViewModel.DirectoryDatabase.ReadContactCategoriesAsync(False)
        Dim CatCombos As List(Of BrComboBoxItem) = New List(Of BrComboBoxItem)
        For Each Cat As Category In CatList
            ViewModel.AddCategoryToList(CatCombos, Cat)
        Next
        _ViewModel.ContactCategories = CatCombos
        ' Reselects by comparing the displayed Value with the typed text. The first match wins, so
        ' an existing category with the same text may be chosen instead.
        For Each CatItem As BrComboBoxItem In CatCombos
            If CatItem.Value = GI.AnswerText Then
                _ViewModel.SelectedContactCategory = CatItem
                Exit For
            End If
        Next

    End Sub


    Public Property CopyToClipboardCommand As New DelegateCommand(AddressOf CopyToClipboard)
    ''' <summary>
    ''' Builds a plain-text card from localised "label: value" format strings, with blank lines
    ''' after Email3, Address and Category, then copies it to the clipboard.
    ''' </summary>
    Private Sub CopyToClipboard()
        Try
            Dim ContactText As New StringBuilder(String.Format(GeneralResources.NameColonValueText, ViewModel.Contact.Name) & Environment.NewLine)

            With ViewModel.Contact
                ContactText.AppendLine(String.Format(GeneralResources.CompanyNameColonValueText, .CompanyName))
                ContactText.AppendLine(String.Format(GeneralResources.JobTitleColonValueText, .JobTitle))
                ContactText.AppendLine(String.Format(GeneralResources.Tel1ColonValueText, .Telephone1))
                ContactText.AppendLine(String.Format(GeneralResources.Tel2ColonValueText, .Telephone2))
                ContactText.AppendLine(String.Format(GeneralResources.MobileColonValueText, .Mobile))
                ContactText.AppendLine(String.Format(GeneralResources.FaxColonValueText, .Fax))
                ContactText.AppendLine(String.Format(GeneralResources.Email1ColonValueText, .Email1))
                ContactText.AppendLine(String.Format(GeneralResources.Email2ValueColonText, .Email2))
                ContactText.AppendLine(String.Format(GeneralResources.Email3ColonValueText, .Email3) & Environment.NewLine)
                ContactText.AppendLine(String.Format(GeneralResources.AddressColonValueText, .Address) & Environment.NewLine)

                ContactText.AppendLine(String.Format(GeneralResources.CategoryColonValueText, _ViewModel.SelectedContactCategory?.Value) & Environment.NewLine)
                ContactText.AppendLine(GeneralResources.NotesColonText)
                ContactText.AppendLine(.Notes)
                Clipboard.SetText(ContactText.ToString())
            End With
        Catch ex As Exception
            ' Any failure, including a missing contact or a clipboard error, is shown as a message
            ' rather than thrown.
            MessageBox.Show(ex.Message, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End Try

    End Sub


    Public Property ChangePasswordCommand As New DelegateCommand(AddressOf EditPassword)
    Public Property ClearPasswordCommand As New DelegateCommand(AddressOf ClearPassword)
    Public Property ClearOTPKeyCommand As New DelegateCommand(AddressOf ClearOTPKey)


    ''' <summary>
    ''' Asks for confirmation, with No as the default. On Yes it clears both stored password forms
    ''' and requires a password change at next login. Only the in-memory contact changes here.
    ''' </summary>
    Private Sub ClearPassword()
        Dim M As New StringBuilder()
        M.AppendLine(Directory6.My.Resources.DirectoryStringResources.ClearPasswordPrompt1Text)
        M.AppendLine()
        M.AppendLine(Directory6.My.Resources.DirectoryStringResources.ClearPasswordPrompt2Text)
        M.AppendLine()
        M.AppendLine(Directory6.My.Resources.DirectoryStringResources.ClearPasswordPrompt3Text)
        M.AppendLine()
        M.AppendLine(Directory6.My.Resources.DirectoryStringResources.ClearPasswordPrompt4Text)

        ' Any answer other than No counts as confirmation. With YesNo buttons, that means only
        ' Yes.
        If MessageBox.Show(M.ToString, GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) _
             <> MessageBoxResult.No Then
            ViewModel.Contact.PasswordMd5 = String.Empty
            ViewModel.Contact.BrPassword = String.Empty
            ViewModel.Contact.LoginMustChangePassword = True
        End If
    End Sub


    Private Sub EditPassword()
        ' The dialog's owner is the nearest ancestor Window. Whether blank passwords are accepted
        ' comes from the directory settings.
        Dim EPW As New EditPasswordWindow With {.Owner = FindParent(Of Window)(Me), .AllowBlankPasswords = _ViewModel.DirectoryDatabase.DirectorySettings.AllowBlankPasswords}
        Dim Result As Boolean? = EPW.ShowDialog
        ' A Nothing dialog result counts as False here, so closing the window without confirming
        ' changes nothing.
        If Result Then
            ' A blank or whitespace-only password, such as "   ", is stored as empty in both
            ' fields. Otherwise both stored forms are derived from the same plaintext.
            If String.IsNullOrWhiteSpace(EPW.NewPasswordBox.Password) Then
                _ViewModel.Contact.PasswordMd5 = String.Empty
                ViewModel.Contact.BrPassword = String.Empty
            Else
                _ViewModel.Contact.PasswordMd5 = DirectoryShared.CreateMd5Hash(EPW.NewPasswordBox.Password)
                _ViewModel.Contact.BrPassword = DirectoryShared.CreateBrPassword(EPW.NewPasswordBox.Password)

            End If
        End If
    End Sub


    ''' <summary>
    ''' Host callback that receives a List copy of the allowed station hours each time a view model
    ''' is assigned.
    ''' </summary>
    Public Delegate Sub PopulateAllowedStationHoursMethod(sender As ContactView, items As List(Of AllowedStationDisplayInfo))
    Public Property PopulateAllowedStationHoursDelegate As PopulateAllowedStationHoursMethod
        Get
            Return _PopulateAllowedStationHoursDelegate
        End Get
        Set(value As PopulateAllowedStationHoursMethod)
            If _PopulateAllowedStationHoursDelegate Is Nothing OrElse Not _PopulateAllowedStationHoursDelegate.Equals(value) Then
                _PopulateAllowedStationHoursDelegate = value
                NotifyPropertyChanged("PopulateAllowedStationHoursDelegate")
            End If
        End Set
    End Property
    Private _PopulateAllowedStationHoursDelegate As PopulateAllowedStationHoursMethod

    ''' <summary>
    ''' Host callback that adds entries directly into the live collection. It returns True when
    ''' something was accepted.
    ''' </summary>
    Public Delegate Function AddAllowedStationHoursFunction(sender As ContactView, allowedStationHours As ObservableCollection(Of AllowedStationDisplayInfo)) As Boolean
    Public Property AddAllowedStationHoursDelegate As AddAllowedStationHoursFunction
        Get
            Return _AddAllowedStationHoursDelegate
        End Get
        Set(value As AddAllowedStationHoursFunction)
            If _AddAllowedStationHoursDelegate Is Nothing OrElse Not _AddAllowedStationHoursDelegate.Equals(value) Then
                _AddAllowedStationHoursDelegate = value
                NotifyPropertyChanged("AddAllowedStationHoursDelegate")
            End If
        End Set
    End Property
    Private _AddAllowedStationHoursDelegate As AddAllowedStationHoursFunction

    Private Sub AddAllowedStationHourButton_Click(sender As Object, e As RoutedEventArgs) Handles AddAllowedStationHourButton.Click
        ' After an accepted add, the list is rebuilt in sorted order and the contact is marked
        ' edited. A False result leaves everything untouched.
        If AddAllowedStationHoursDelegate IsNot Nothing AndAlso AddAllowedStationHoursDelegate.Invoke(Me, ViewModel.AllowedStationHours) Then
            Dim StationDisplayInfo As List(Of AllowedStationDisplayInfo) = ViewModel.AllowedStationHours.ToList

            ' A new sorted collection replaces the old one rather than sorting it in place.
            ' Entries are ordered by DatabaseName, then StationId, then DayNumber, so ("A",1,3)
            ' comes before ("A",2,1).
            ViewModel.AllowedStationHours = New ObservableCollection(Of AllowedStationDisplayInfo)(StationDisplayInfo _
                .OrderBy(Function(f) f.DatabaseName) _
                .ThenBy(Function(f) f.StationId) _
                .ThenBy(Function(f) f.DayNumber) _
                )
            ViewModel.UpdateAllowedStationHours()
            ViewModel.Contact.IsEdited = True

        End If
    End Sub


    Public Property EditAllowedStationHoursCommand As DelegateCommand(Of AllowedStationDisplayInfo) = New DelegateCommand(Of AllowedStationDisplayInfo)(AddressOf EditAllowedStationHours)

    ''' <summary>
    ''' Does nothing for a Nothing item. Otherwise it follows the same accept, re-sort, update and
    ''' mark-edited sequence as adding.
    ''' </summary>
    Private Sub EditAllowedStationHours(item As AllowedStationDisplayInfo)

        If item IsNot Nothing Then
            If EditAllowedStationHoursDelegate IsNot Nothing AndAlso EditAllowedStationHoursDelegate.Invoke(Me, ViewModel.AllowedStationHours, item) Then
                Dim StationDisplayInfo As List(Of AllowedStationDisplayInfo) = ViewModel.AllowedStationHours.ToList

                ViewModel.AllowedStationHours = _
                    New ObservableCollection(Of AllowedStationDisplayInfo)(StationDisplayInfo _
                                                                           .OrderBy(Function(f) f.DatabaseName) _
                                                                           .ThenBy(Function(f) f.StationId) _
                                                                           .ThenBy(Function(f) f.DayNumber))
                ViewModel.UpdateAllowedStationHours()
                ViewModel.Contact.IsEdited = True

            End If
        End If
    End Sub

    ''' <summary>
    ''' Host callback that edits one item, with the whole collection available. It returns True to
    ''' accept the edit.
    ''' </summary>
    Public Delegate Function EditAllowedStationHoursFunction(
        sender As ContactView,
        allowedStationHours As ObservableCollection(Of AllowedStationDisplayInfo),
        item As AllowedStationDisplayInfo) As Boolean
    Public Property EditAllowedStationHoursDelegate As EditAllowedStationHoursFunction
        Get
            Return _EditAllowedStationHoursDelegate
        End Get
        Set(value As EditAllowedStationHoursFunction)
            If _EditAllowedStationHoursDelegate Is Nothing OrElse Not _EditAllowedStationHoursDelegate.Equals(value) Then
                _EditAllowedStationHoursDelegate = value
                NotifyPropertyChanged("EditAllowedStationHoursDelegate")
            End If
        End Set
    End Property
    Private _EditAllowedStationHoursDelegate As EditAllowedStationHoursFunction

    Public Property RemoveAllowedStationHoursCommand As DelegateCommand(Of AllowedStationDisplayInfo) = New DelegateCommand(Of AllowedStationDisplayInfo)(AddressOf RemoveAllowedStationHour)
    ''' <summary>
    ''' Removes the row immediately, without confirmation. Removing an item that is not in the
    ''' collection does nothing, but the contact is still marked edited.
    ''' </summary>
    Private Sub RemoveAllowedStationHour(item As AllowedStationDisplayInfo)
        If item IsNot Nothing AndAlso ViewModel IsNot Nothing Then
            ViewModel.AllowedStationHours?.Remove(item)
            ViewModel.UpdateAllowedStationHours()
            ViewModel.Contact.IsEdited = True
        End If
    End Sub


    Public Property PrintContactCommand As DelegateCommand = New DelegateCommand(AddressOf Print, AddressOf CanPrint)
    ''' <summary>
    ''' Enabled only for a loaded contact whose Reference is above 0. It is re-checked whenever the
    ''' contact raises a Reference change.
    ''' </summary>
    Private Function CanPrint() As Boolean
        Return ViewModel?.Contact IsNot Nothing AndAlso _ViewModel.Contact.Reference > 0
    End Function

    ''' <summary>
    ''' Offers a print dialog limited to a single page and prints a paginator built from the contact
    ''' and database. ExitMethod2 runs whether printing is cancelled, succeeds or fails.
    ''' </summary>
    Private Async Sub Print()
        If _ViewModel?.Contact IsNot Nothing Then
            Const DebugMode As DebugMode = Common6.DebugMode.Directory6UI

            EnterMethod2(DebugMode, "")
            Dim PD As New System.Windows.Controls.PrintDialog With {
                .CurrentPageEnabled = False,
                .MinPage = 1, .MaxPage = 1,
                .SelectedPagesEnabled = False,
                .UserPageRangeEnabled = False
                }
            If PD.ShowDialog = True Then
                Try
                    Dim Document = Await Printing.GetPrintDocumentPaginator(ViewModel.Contact, _ViewModel.DirectoryDatabase)
                    PD.PrintDocument(Document.Paginator, Document.Title)
                Catch ex As Exception
                    ' Print failures are recorded through AppendException under
                    ' ___BRDebug.DebugMode rather than shown to the user.
                    AppendException(___BRDebug.DebugMode, ex)
                End Try
            End If
            ExitMethod2(DebugMode, "")

        End If
    End Sub


    ''' <summary>
    ''' Acts only on a real change: RemovedItems is empty on the first selection. It also requires a
    ''' current group with Reference above 0 and a contact with custom permissions.
    ''' </summary>
    Private Async Sub SecurityGroupComboBox_SelectionChanged(sender As Object, e As SelectionChangedEventArgs)
        Dim GroupComboBox As Telerik.Windows.Controls.RadComboBox = TryCast(sender, Telerik.Windows.Controls.RadComboBox)
        If GroupComboBox IsNot Nothing AndAlso _ViewModel IsNot Nothing AndAlso e.RemovedItems IsNot Nothing AndAlso e.RemovedItems.Count <> 0 _
            AndAlso _ViewModel?.SecurityGroup IsNot Nothing AndAlso _ViewModel.SecurityGroup.Reference > 0 AndAlso Not _ViewModel.Contact.UseSecurityGroupDefaults Then
            Dim NewGroup As SecurityGroup = CType(GroupComboBox.SelectedItem, SecurityGroup)
            If MessageBox.Show(String.Format(Directory6.My.Resources.Directory6UIStringResources.AssignedContactToOtherSecurityGroupPromptText, NewGroup.Description),
                               GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question) = MessageBoxResult.Yes Then
                ' On Yes, the contact reverts to group defaults and takes the new group's
                ' permissions. This sets the contact directly, so the view's own
                ' UseSecurityGroupDefaults notification is not raised. On No, the custom
                ' permissions are kept.
                _ViewModel.Contact.UseSecurityGroupDefaults = True
                Try
                    Dim Permissions As PermissionsList = Await _ViewModel.DirectoryDatabase.ReadSecurityGroupPermissionsAsync(NewGroup.Reference, False)
                    ' A missing permissions result, or a read error, leaves an empty
                    ' PermissionsList rather than Nothing.
                    If Permissions Is Nothing Then
                        Permissions = New PermissionsList()
                    End If
                    _ViewModel.PermissionsCollection = Permissions
                Catch ex As Exception
                    ReportError(Directory6.My.Resources.DirectoryStringResources.ReadingSecurityGroupPermissionsErrorText, ex, False)
                    _ViewModel.PermissionsCollection = New PermissionsList()
                End Try
            End If
        End If
    End Sub


    Private Sub AllowedStationHoursList_RowActivated(sender As Object, e As RowEventArgs) Handles AllowedStationHoursList.RowActivated
        Dim SelectedItem As AllowedStationDisplayInfo = TryCast(e?.Row.DataContext, AllowedStationDisplayInfo)
        ' Activating a row opens the same edit flow as EditAllowedStationHoursCommand, but only
        ' when the grid also has a selection.
        If SelectedItem Is Nothing = False AndAlso AllowedStationHoursList.SelectedItem IsNot Nothing Then
            EditAllowedStationHoursCommand.Execute(SelectedItem)
        End If
    End Sub


    Private Sub AllowLoginCheckBox_Unchecked(sender As Object, e As RoutedEventArgs) Handles AllowLoginCheckBox.Unchecked
        ' Moves the selection to the details tab unless the details or notes tab is already
        ' showing.
        If Not ContactDetailsTabItem.IsSelected AndAlso Not NotesTabItem.IsSelected Then
            ContactDetailsTabItem.IsSelected = True
        End If
    End Sub

#Region " OTPKey "

    ''' <summary>
    ''' After confirmation, with No as the default, clears the OTP key in the database at once by
    ''' passing Nothing as the key.
    ''' </summary>
    Private Async Sub ClearOTPKey()
        If MessageBox.Show(Directory6.My.Resources.DirectoryStringResources.ClearContactOTPPromptText, GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) _
             <> MessageBoxResult.No Then
            Try
                With _ViewModel
                    Dim RV As Boolean = Await .DirectoryDatabase.ChangeUserOTPKeyAsync(.Contact.Reference, Nothing)
                    ' The local HasOTPKey flag and the confirmation message change only when the
                    ' database call returns True. A False result changes nothing and shows
                    ' nothing.
                    If RV Then
                        .Contact.HasOTPKey = False
                        MessageBox.Show(Directory6.My.Resources.DirectoryStringResources.OTPHasBeenRemovedText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Information)

                    End If
                End With

            Catch ex As Exception
                ' Exceptions from the database call are reported, and the contact's flag is left
                ' as it was.
                ReportError(Directory6.My.Resources.DirectoryStringResources.ClearContactOTPErrorText, ex, False)
            End Try
        End If
    End Sub

#End Region


End Class

End Namespace
