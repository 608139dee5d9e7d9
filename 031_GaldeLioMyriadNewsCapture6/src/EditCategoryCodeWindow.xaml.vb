' Runs a modal dialog for editing one CategoryCode, mainly which text fields it searches. The
' constructor assigns the code, and the Code setter ticks the checkboxes that match its
' FieldsToCheck flags. Property changes raised by the code and user clicks on the checkboxes set
' IsEdited. OK checks that the match text is not blank and that at least one box is ticked, then
' writes the combined flags back to the code and closes with DialogResult True. Cancel closes with
' False and leaves FieldsToCheck as it was.
Imports System.ComponentModel
Imports System.Windows

Imports GaldeLio.Common6.UI.TelerikMethods
Imports GaldeLio.Common6.UI.BackgroundColourManager
Imports GaldeLio.MyriadNewsDatabaseCore6
Imports GaldeLio.MyriadNewsDatabaseCore6.CategoryCode

Public Class EditCategoryCodeWindow
    Implements INotifyPropertyChanged

#Region "INotifyPropertyChanged implementation"
    Public Shadows Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub
#End Region

#Region "Properties"

    Private _IsEdited As Boolean
    Public Property IsEdited() As Boolean
        Get
            Return _IsEdited
        End Get
        Set(value As Boolean)
            ' Raises PropertyChanged only when the value really changes, so repeated edits notify
            ' once.
            If Not _IsEdited.Equals(value) Then
                _IsEdited = value
                NotifyPropertyChanged(NameOf(IsEdited))
            End If
        End Set
    End Property

#End Region

#Region "SaveButton and Return"

    Private Sub OkButton_Click(sender As Object, e As RoutedEventArgs) _
        Handles OkButton.Click

        ' Validation happens before any flags are written, so a rejected OK leaves FieldsToCheck
        ' untouched and the dialog open.
        If String.IsNullOrWhiteSpace(_Code.TextToMatch) Then
            MessageBox.Show("The text to match cannot be empty.",
                            GaldeLio.Common6.___BRGeneral.GetApplicationTitle(),
                            MessageBoxButton.OK,
                            MessageBoxImage.Warning)
            Return
        End If

        ' Starts with no flags set; each ticked box ORs in its flag, so ticking Title and Body
        ' gives Title Or Body.
        Dim FieldsToCheck As CategoryCodeFieldEnum
        If TitleCheckbox.IsChecked.GetValueOrDefault Then FieldsToCheck = FieldsToCheck Or CategoryCodeFieldEnum.Title
        If CutCheckbox.IsChecked.GetValueOrDefault Then FieldsToCheck = FieldsToCheck Or CategoryCodeFieldEnum.Cut
        If BodyCheckbox.IsChecked.GetValueOrDefault Then FieldsToCheck = FieldsToCheck Or CategoryCodeFieldEnum.Body
        If CategoryCheckbox.IsChecked.GetValueOrDefault Then FieldsToCheck = FieldsToCheck Or CategoryCodeFieldEnum.Category

        ' Catches the case where no box is ticked and the combined value stays zero.
        If FieldsToCheck <= 0 Then
            MessageBox.Show("At least one field to search in must be specified.",
                            GaldeLio.Common6.___BRGeneral.GetApplicationTitle(),
                            MessageBoxButton.OK,
                            MessageBoxImage.Warning)
            Return
        End If

        ' The flags are stored only on a successful OK, never on Cancel.
        _Code.FieldsToCheck = FieldsToCheck

        ' In WPF, setting DialogResult closes a window shown with ShowDialog and makes that call
        ' return True.
        Me.DialogResult = True
    End Sub

    Private Sub CancelButton_Click(sender As Object, e As RoutedEventArgs) _
        Handles CancelButton.Click
        Me.DialogResult = False
    End Sub

#End Region

    Public Sub New(code As CategoryCode)

        ' This call is required by the designer.
        InitializeComponent()

        ' Must come after InitializeComponent, because the Code setter calls SetFields, which
        ' needs the checkboxes to exist.
        Me.Code = code

    End Sub

#Region "Misc"

    ''' <summary>
    ''' WithEvents lets _Code_PropertyChanged follow whichever object is assigned here.
    ''' </summary>
    Private WithEvents _Code As CategoryCode
    Public Property Code() As CategoryCode
        Get
            Return _Code
        End Get
        Set(value As CategoryCode)
            If _Code Is Nothing OrElse Not _Code.Equals(value) Then
                _Code = value
                NotifyPropertyChanged(NameOf(Code))
                SetFields()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Only ever ticks boxes and never clears them, so a flag that is not set leaves its box as it
    ''' was.
    ''' </summary>
    Private Sub SetFields()
        ' The bitwise And is nonzero only when that flag is present, and nonzero converts to True.
        If _Code.FieldsToCheck And CategoryCodeFieldEnum.Body Then BodyCheckbox.IsChecked = True
        If _Code.FieldsToCheck And CategoryCodeFieldEnum.Category Then CategoryCheckbox.IsChecked = True
        If _Code.FieldsToCheck And CategoryCodeFieldEnum.Cut Then CutCheckbox.IsChecked = True
        If _Code.FieldsToCheck And CategoryCodeFieldEnum.Title Then TitleCheckbox.IsChecked = True
    End Sub

#End Region

#Region "Change tracking"

    Private Sub _Code_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) _
        Handles _Code.PropertyChanged
        IsEdited = True
    End Sub

    ''' <summary>
    ''' Click is raised by user interaction, not by the IsChecked assignments in SetFields, so
    ''' loading a code does not mark the dialog as edited.
    ''' </summary>
    Private Sub BodyCheckbox_Click(sender As Object, e As RoutedEventArgs) _
        Handles BodyCheckbox.Click
        IsEdited = True
    End Sub

    Private Sub CategoryCheckbox_Click(sender As Object, e As RoutedEventArgs) _
        Handles CategoryCheckbox.Click
        IsEdited = True
    End Sub

    Private Sub CutCheckbox_Click(sender As Object, e As RoutedEventArgs) _
        Handles CutCheckbox.Click
        IsEdited = True
    End Sub

    Private Sub TitleCheckbox_Click(sender As Object, e As RoutedEventArgs) _
        Handles TitleCheckbox.Click
        IsEdited = True
    End Sub

#End Region

#Region "Window init and close"

    Private Sub EditCategoryCodeWindow_Loaded(sender As Object, e As RoutedEventArgs) _
        Handles Me.Loaded

        ' Uses the current thread's culture for formatting in bound controls.
        Me.Language = System.Windows.Markup.XmlLanguage.GetLanguage(System.Threading.Thread.CurrentThread.CurrentCulture.Name)

        HelperWpf.RemoveWindowControlBoxes(Me)

    End Sub

    Protected Overrides Sub OnSourceInitialized(e As EventArgs)

        ' Runs in OnSourceInitialized because the window handle exists by then.
        If Current.IsDarkTheme Then HookWindowForBackground(Me)

    End Sub
#End Region

End Class
