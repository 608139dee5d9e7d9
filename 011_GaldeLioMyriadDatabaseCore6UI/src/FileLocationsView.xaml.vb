' Code-behind for a WPF panel that edits file locations held in a bound SharedSettings object,
' chiefly the list of additional media locations, each covering a range of media ids. Prism
' commands add, edit and remove entries, and double-clicking a grid row routes through the edit
' command. Add and edit both open an AdditionalMediaLocationWindow as a modal dialog and pass it
' the full list along with the entry being worked on. All three handlers read SharedSettings, so
' it must be set before any command runs.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Prism.Commands
Imports Telerik.Windows.Controls
Imports GaldeLio.Common6.Logging
Imports BRRegistry
Public Class FileLocationsView
    Inherits UserControl
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Raises PropertyChanged for the given name; the dependency properties below notify through
    ''' WPF's own mechanism and do not call this.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Public Property SharedSettings As SharedSettings
        Get
            Return GetValue(SharedSettingsProperty)
        End Get
        Set(value As SharedSettings)
            SetValue(SharedSettingsProperty, value)
        End Set
    End Property
    ''' <summary>
    ''' Defaults to Nothing, which makes the double-click handler return early.
    ''' </summary>
    Public Shared ReadOnly SharedSettingsProperty As DependencyProperty = DependencyProperty.Register(NameOf(SharedSettings), GetType(SharedSettings), GetType(FileLocationsView), New PropertyMetadata(Nothing))


    Private Sub AdditionalMediaLocationsList_MouseDoubleClick(sender As Object, e As MouseButtonEventArgs) Handles AdditionalMediaLocationsList.MouseDoubleClick
        If SharedSettings Is Nothing Then Return
        ' SelectedItem is Nothing when no row is selected, and the edit handler then returns
        ' without opening a window.
        Dim grid As RadGridView = sender
        Dim loc As SharedSettings.FileLocationsClass.AdditionalMediaLocation = grid.SelectedItem
        EditAlternateMediaLocationCommand.Execute(loc)
        Return
    End Sub

    Public Property ShowLocalCacheOptions As Boolean
        Get
            Return GetValue(ShowLocalCacheOptionsProperty)
        End Get
        Set(value As Boolean)
            SetValue(ShowLocalCacheOptionsProperty, value)
        End Set
    End Property
    Public Shared ReadOnly ShowLocalCacheOptionsProperty As DependencyProperty = DependencyProperty.Register(NameOf(ShowLocalCacheOptions), GetType(Boolean), GetType(FileLocationsView), New PropertyMetadata(False))

    Public ReadOnly Property IsLocalCacheOptionEnabled As Boolean
        Get
            ' A nonzero DWORD named ShowLocalCacheOptions under the shared HKCU key means enabled.
            ' It is read on every get and raises no change notification.
            Return ReadDWord(HiveConstants.HKEY_CURRENT_USER, SharedSettings.SharedHkcuRegistryKeyBase, NameOf(ShowLocalCacheOptions)) <> 0
        End Get
    End Property

    Public Property ShowDirectoryName As Boolean
        Get
            Return GetValue(ShowDirectoryNameProperty)
        End Get
        Set(value As Boolean)
            SetValue(ShowDirectoryNameProperty, value)
        End Set
    End Property
    Public Shared ReadOnly ShowDirectoryNameProperty As DependencyProperty = DependencyProperty.Register(NameOf(ShowDirectoryName), GetType(Boolean), GetType(FileLocationsView), New PropertyMetadata(False))


    Public ReadOnly Property EditAlternateMediaLocationCommand As New DelegateCommand(Of SharedSettings.FileLocationsClass.AdditionalMediaLocation)(AddressOf EditAlternateMediaLocation)
    ''' <summary>
    ''' Hands the existing entry to the dialog as OriginalMediaLocation; the dialog's result is not
    ''' used here.
    ''' </summary>
    Private Sub EditAlternateMediaLocation(location As SharedSettings.FileLocationsClass.AdditionalMediaLocation)
        If location Is Nothing Then Return
        Dim Window As New AdditionalMediaLocationWindow With
                {
                .AllLocations = SharedSettings.FileLocations.AdditionalMediaLocations,
                .OriginalMediaLocation = location
                }
        Dim result As Boolean? = Window.ShowDialog
        If result Then
            'Do Nothing
        End If
        Window.Close()
        Return
    End Sub

    Public ReadOnly Property AddAlternateMediaLocationCommand As New DelegateCommand(AddressOf AddAlternateMediaLocation)
    Private Sub AddAlternateMediaLocation()
        Dim location As New SharedSettings.FileLocationsClass.AdditionalMediaLocation
        Dim window As New AdditionalMediaLocationWindow

        ' Highest EndMediaId across the existing entries, or 0 when the list is empty.
        Dim lastend As Integer = SharedSettings.FileLocations.AdditionalMediaLocations.OrderByDescending(Function(l) l.EndMediaId).Select(Function(l) l.EndMediaId).FirstOrDefault
        ' A new range is placed after the last one only when there is room below 99999999; an
        ' empty list, or one already ending at 99999999, gets the default 10001–20000.
        If lastend > 0 And lastend < 99999999 Then
            'previous location found.  We are not at the end..  add a new range here to be sure
            location.StartMediaId = lastend + 1
            ' The range ends at the next multiple of 10000, capped at 99999999. For example,
            ' lastend 20000 gives start 20001, then 20001 \ 10000 * 10000 + 10000 = 30000.
            location.EndMediaId = Math.Min(99999999, location.StartMediaId \ 10000 * 10000 + 10000)
        Else
            'no previous location found
            location.StartMediaId = 10001
            location.EndMediaId = 20000
        End If
        ' New entries start with the main media path.
        location.Path = SharedSettings.FileLocations.Media

        window.AllLocations = SharedSettings.FileLocations.AdditionalMediaLocations
        window.OriginalMediaLocation = location
        Dim result As Boolean? = window.ShowDialog
        If result Then
            ' The entry is added only when the dialog returns True; Cancel or Nothing leaves the
            ' list unchanged.
            SharedSettings.FileLocations.AdditionalMediaLocations.Add(location)
            ' Replaces the collection with a copy sorted by StartMediaId, so the new range sits in
            ' id order.
            SharedSettings.FileLocations.AdditionalMediaLocations = New ObservableCollection(Of SharedSettings.FileLocationsClass.AdditionalMediaLocation)(SharedSettings.FileLocations.AdditionalMediaLocations.OrderBy(Function(l) l.StartMediaId).ToArray)
        End If
        window.Close()
        Return
    End Sub


    Public ReadOnly Property RemoveAlternateMediaLocationCommand As New DelegateCommand(Of SharedSettings.FileLocationsClass.AdditionalMediaLocation)(AddressOf RemoveAlternateMediaLocation)
    Private Sub RemoveAlternateMediaLocation(item As SharedSettings.FileLocationsClass.AdditionalMediaLocation)
        ' Removing an item that is not in the list, or Nothing, leaves the list unchanged.
        SharedSettings.FileLocations.AdditionalMediaLocations.Remove(item)
    End Sub



End Class
