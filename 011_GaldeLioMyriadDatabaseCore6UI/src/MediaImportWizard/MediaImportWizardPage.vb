' Represents one step of a wizard as a bindable object. Its type is fixed at construction, while
' its title, description and flags for side-panel visibility, completion and being current can
' change. Each setter stores the value and raises PropertyChanged only when the value differs, so
' bound views refresh without redundant events.
Imports System.ComponentModel

Namespace MediaImportWizard
Public Class MediaImportWizardPage
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' The name passed in must match the property name exactly, or bound views will not pick up the
    ''' change.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    ''' <summary>
    ''' The title and description go through their setters, so each raises PropertyChanged, but
    ''' nothing can be subscribed yet.
    ''' </summary>
    Sub New(title As String, description As String, type As MediaImportWizardPageEnum)
        _PageType = type
        PageTitle = title
        PageDescription = description
    End Sub

    ''' <summary>
    ''' Only the constructor writes this, so a page's type never changes afterwards.
    ''' </summary>
    Private _PageType As MediaImportWizardPageEnum
    Public ReadOnly Property PageType() As MediaImportWizardPageEnum
        Get
            Return _PageType
        End Get
    End Property


    ''' <summary>
    ''' Defaults to True, so new pages show in the side panel unless they are hidden explicitly.
    ''' </summary>
    Private _IsVisibleInSidePanel As Boolean = True
    Public Property IsVisibleInSidePanel() As Boolean
        Get
            Return _IsVisibleInSidePanel
        End Get
        Set(ByVal value As Boolean)
            If _IsVisibleInSidePanel.Equals(value) = False Then
                _IsVisibleInSidePanel = value
                NotifyPropertyChanged("IsVisibleInSidePanel")
            End If
        End Set
    End Property

    Private _IsCompleted As Boolean
    Public Property IsCompleted() As Boolean
        Get
            Return _IsCompleted
        End Get
        Set(ByVal value As Boolean)
            If _IsCompleted.Equals(value) = False Then
                _IsCompleted = value
                NotifyPropertyChanged("IsCompleted")
            End If
        End Set
    End Property

    Private _IsCurrent As Boolean
    Public Property IsCurrent() As Boolean
        Get
            Return _IsCurrent
        End Get
        Set(ByVal value As Boolean)
            If _IsCurrent.Equals(value) = False Then
                _IsCurrent = value
                NotifyPropertyChanged("IsCurrent")
            End If
        End Set
    End Property

    Private _PageTitle As String
    Public Property PageTitle() As String
        Get
            Return _PageTitle
        End Get
        Set(ByVal value As String)
            ' The Nothing check keeps Equals from being called on a null field. While the title is
            ' Nothing, every assignment notifies, even Nothing again. Setting "A" twice notifies
            ' only once.
            If _PageTitle Is Nothing OrElse _PageTitle.Equals(value) = False Then
                _PageTitle = value
                NotifyPropertyChanged("PageTitle")
            End If
        End Set
    End Property


    Private _PageDescription As String
    Public Property PageDescription() As String
        Get
            Return _PageDescription
        End Get
        Set(ByVal value As String)
            ' Follows the same null-first comparison as PageTitle.
            If _PageDescription Is Nothing OrElse _PageDescription.Equals(value) = False Then
                _PageDescription = value
                NotifyPropertyChanged("PageDescription")
            End If
        End Set
    End Property

End Class
End Namespace
