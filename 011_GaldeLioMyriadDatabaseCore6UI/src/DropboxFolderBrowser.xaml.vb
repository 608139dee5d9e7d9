' Defines a bindable folder node: each FolderInfo carries display data and nests its children in
' an observable Folders collection, so a folder hierarchy is one tree of these objects. Most
' setters raise PropertyChanged only when the value differs, so bound controls refresh without
' redundant notifications.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.UI.FormUtils
Imports Telerik.Windows.Controls
Imports Telerik.Windows.Controls.TreeView
Imports System.Runtime.CompilerServices
Imports System.ComponentModel

<DebuggerDisplay("{Path}")>
Public Class FolderInfo
    Implements INotifyPropertyChanged
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Friend Sub NotifyPropertyChanged(propName As String)
        ' Callers pass the property name as a literal, so renaming a property means updating its
        ' string too.
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub
    ''' <summary>
    ''' Path, Name and IsRoot raise no PropertyChanged, so bindings will not see changes made after
    ''' the node is displayed.
    ''' </summary>
    Public Property Path As String

    Public Property Name As String
    Public Property IsRoot As Boolean
    Private _Level As Integer
    Public Property Level As Integer
        Get
            Return _Level
        End Get
        Set(value As Integer)
            ' Comparing by value skips the event when the same level is reassigned.
            If Not _Level.Equals(value) Then
                _Level = value
                NotifyPropertyChanged("Level")
            End If
        End Set
    End Property
    Private _IsDummy As Boolean
    Public Property IsDummy As Boolean
        Get
            Return _IsDummy
        End Get
        Set(value As Boolean)
            If Not _IsDummy.Equals(value) Then
                _IsDummy = value
                NotifyPropertyChanged("IsDummy")
            End If
        End Set
    End Property
    Private _IsExpanded As Boolean
    Public Property IsExpanded As Boolean
        Get
            Return _IsExpanded
        End Get
        Set(value As Boolean)
            If Not _IsExpanded.Equals(value) Then
                _IsExpanded = value
                NotifyPropertyChanged("IsExpanded")
            End If
        End Set
    End Property

    Private _Icon As ImageSource
    Public Property Icon As ImageSource
        Get
            Return _Icon
        End Get
        Set(value As ImageSource)
            ' A null current icon always counts as a change, so setting Nothing over Nothing still
            ' raises the event.
            If _Icon Is Nothing OrElse Not _Icon.Equals(value) Then
                _Icon = value
                NotifyPropertyChanged("Icon")
            End If
        End Set
    End Property

    Private _Tooltip As String
    Public Property Tooltip As String
        Get
            Return _Tooltip
        End Get
        Set(value As String)
            If _Tooltip Is Nothing OrElse Not _Tooltip.Equals(value) Then
                _Tooltip = value
                NotifyPropertyChanged("Tooltip")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Starts as an empty collection, so a new node has no children rather than Nothing; adding or
    ''' removing items notifies through the collection itself.
    ''' </summary>
    Private _Folders As New ObjectModel.ObservableCollection(Of FolderInfo)
    Public Property Folders As ObjectModel.ObservableCollection(Of FolderInfo)
        Get
            Return _Folders
        End Get
        Set(value As ObjectModel.ObservableCollection(Of FolderInfo))
            ' Equals here is reference identity, so only assigning a different collection instance
            ' raises Folders.
            If _Folders Is Nothing OrElse Not _Folders.Equals(value) Then
                _Folders = value
                NotifyPropertyChanged("Folders")
            End If
        End Set
    End Property
End Class
