' Modal WPF dialog that edits a GroupSettings object handed to its constructor and exposed through
' a change-notifying property. After the window source is initialized, dark themes hook the
' background; once loaded, culture is applied and control boxes removed. OK and Cancel set
' DialogResult for the caller.
Imports System.Windows
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadDatabaseCore6.ImporterGroups

Namespace ImporterGroups
''' <summary>
''' Implements the user interface for import time and duration.
''' </summary>
Public Class GroupImportTimeWindow
    Implements System.ComponentModel.INotifyPropertyChanged

#Region "PROPERTY CHANGED DEFINITION"

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))

    End Sub

#End Region


#Region "PROPERTIES"

    Private _GroupSettings As GroupSettings

    Public Property GroupSettings() As GroupSettings
        Get
            Return _GroupSettings
        End Get
        Set(value As GroupSettings)
            ' While the field is still Nothing, any assignment notifies, even of Nothing; after
            ' that, GroupSettings.Equals decides whether a change is raised.
            If _GroupSettings Is Nothing OrElse Not _GroupSettings.Equals(value) Then
                _GroupSettings = value
                NotifyPropertyChanged("GroupSettings")
            End If
        End Set
    End Property

#End Region

#Region "CONSTRUCTOR & HOUSEKEEPING"

    ''' <summary>
    ''' InitializeComponent runs first so the XAML controls exist before the settings are assigned
    ''' and PropertyChanged fires.
    ''' </summary>
    Public Sub New(settings As GroupSettings)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.GroupSettings = settings
    End Sub

    Protected Overrides Sub OnSourceInitialized(e As EventArgs)
        MyBase.OnSourceInitialized(e)
        If TelerikMethods.Current.IsDarkTheme Then
            Call BackgroundColourManager.HookWindowForBackground(Me)
        End If
    End Sub

    Private Sub GroupImportTimeWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Call HelperWpf.SetFrameworkElementCulture(Me)
        Call HelperWpf.RemoveWindowControlBoxes(Me)

    End Sub

#End Region

#Region "BUTTON EVENTS"

    Private Sub OkButton_Click(sender As Object, e As RoutedEventArgs) Handles OkButton.Click
        ' Setting DialogResult closes the window and becomes the value ShowDialog returns.
        Me.DialogResult = True
    End Sub

    Private Sub CancelButton_Click(sender As Object, e As RoutedEventArgs) Handles CancelButton.Click
        Me.DialogResult = False
    End Sub

#End Region

End Class
End Namespace
