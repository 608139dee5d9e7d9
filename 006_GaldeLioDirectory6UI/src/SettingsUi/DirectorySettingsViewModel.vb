' View model for editing directory settings, which it loads from the database when it is built.
' The settings model and the security group collection are WithEvents fields. Any change to the
' model's properties, to the collection or to an item's properties sets IsEdited. Deleted groups
' are kept in a separate list that this class only exposes.
Imports GaldeLio.Common6

Namespace SettingsUi
Public Class DirectorySettingsViewModel
    Implements System.ComponentModel.INotifyPropertyChanged

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
    End Sub

    Public ReadOnly Property DeletedSecurityGroups As New List(Of SecurityGroupViewModel)

    Private _IsEdited As Boolean
    Public Property IsEdited As Boolean
        Get
            Return _IsEdited
        End Get
        Set(value As Boolean)
            ' Only a real change raises PropertyChanged, so setting True again from each edit
            ' event does not notify again.
            If Not Me._IsEdited.Equals(value) Then
                Me._IsEdited = value
                NotifyPropertyChanged("IsEdited")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Opens a connection to the directory's own database name and reads the stored settings into a
    ''' fresh model. The Using block disposes the connection even if reading throws.
    ''' </summary>
    Public Sub New(directoryDb As DirectoryDatabase)
        Me.DirectoryDatabase = directoryDb
        Me.Model = New DirectorySettings
        Using serverConnection = directoryDb.SqlConnectionSettings.GetDatabaseConnection(directoryDb.DatabaseName, False)
            DirectoryDatabase.ReadSettingsFromConnection(Me.Model, serverConnection)
        End Using
    End Sub

    ''' <summary>
    ''' Because these are WithEvents fields, replacing either one through its property moves the
    ''' handlers to the new object.
    ''' </summary>
    Private WithEvents _SecurityGroups As New TrulyObservableCollection(Of SecurityGroupViewModel)
    Private Sub _SecurityGroups_CollectionChanged(sender As Object, e As System.Collections.Specialized.NotifyCollectionChangedEventArgs) Handles _SecurityGroups.CollectionChanged
        IsEdited = True
    End Sub
    Private Sub _SecurityGroups_ItemPropertyChangedEvent(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles _SecurityGroups.ItemPropertyChangedEvent
        IsEdited = True
    End Sub

    Private WithEvents _Model As New DirectorySettings
    Private Sub _Model_PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles _Model.PropertyChanged
        IsEdited = True
    End Sub

    Private _DirectoryDatabase As DirectoryDatabase
    Public Property DirectoryDatabase As DirectoryDatabase
        Get
            Return _DirectoryDatabase
        End Get
        Set(value As DirectoryDatabase)
            _DirectoryDatabase = value
            ' Passing Nothing as the name tells WPF bindings that every property of this object
            ' may have changed.
            NotifyPropertyChanged(Nothing)
        End Set
    End Property
    Public Property Model As DirectorySettings
        Get
            Return _Model
        End Get
        Set(value As DirectorySettings)
            If _Model Is Nothing OrElse Not _Model.Equals(value) Then
                _Model = value
                NotifyPropertyChanged("Model")
            End If
        End Set
    End Property
    Public Property SecurityGroups As TrulyObservableCollection(Of SecurityGroupViewModel)
        Get
            Return _SecurityGroups
        End Get
        Set(value As TrulyObservableCollection(Of SecurityGroupViewModel))
            If _SecurityGroups Is Nothing OrElse Not _SecurityGroups.Equals(value) Then
                ' The old collection is cleared while it is still hooked, so its CollectionChanged
                ' event sets IsEdited before the new collection is assigned and hooked.
                _SecurityGroups?.Clear()
                _SecurityGroups = value
                NotifyPropertyChanged("SecurityGroups")
            End If
        End Set
    End Property
End Class
End Namespace
