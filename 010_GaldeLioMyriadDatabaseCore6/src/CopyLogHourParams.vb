' Carries the inputs for copying one hour of a log from a source start time to a destination start
' time. It also holds the directory database and user to act with, and a flag for resetting advert
' breaks. Each setter stores a new value before raising PropertyChanged, so a listener reading the
' property in the handler sees the new value. The database and user are marked to be skipped by
' System.Text.Json serialization.
Imports System.ComponentModel
Public Class CopyLogHourParams
    Implements INotifyPropertyChanged
    ''' <summary>
    ''' Occurs when a property value changes.
    ''' </summary>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' This Method is called whenever a property is changed and raises the PropertyChanged event.
    ''' </summary>
    ''' <param name="propName">A string with the name of the changed property.</param>
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        ' RaiseEvent does nothing when no handler is attached, so callers need no listener check.
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub


    Private _SourceStartUtc As Date
    Public Property SourceStartUtc As Date
        Get
            Return _SourceStartUtc
        End Get
        Set(value As Date)
            ' Date.Equals compares ticks only. A value that differs only in Kind counts as
            ' unchanged and raises no event.
            If _SourceStartUtc.Equals(value) = False Then
                _SourceStartUtc = value
                NotifyPropertyChanged("SourceStartUtc")
            End If
        End Set
    End Property

    Private _DestStartUtc As Date
    Public Property DestStartUtc As Date
        Get
            Return _DestStartUtc
        End Get
        Set(value As Date)
            If _DestStartUtc.Equals(value) = False Then
                _DestStartUtc = value
                NotifyPropertyChanged("DestStartUtc")
            End If
        End Set
    End Property

    Private _DirectoryDatabase As Directory6.DirectoryDatabase
    <Text.Json.Serialization.JsonIgnore>
    Public Property DirectoryDatabase As Directory6.DirectoryDatabase
        Get
            Return _DirectoryDatabase
        End Get
        Set(value As Directory6.DirectoryDatabase)
            ' While no database is held, any assignment stores and notifies, including Nothing.
            ' After that, Equals on the held object decides whether the value counts as new.
            If _DirectoryDatabase Is Nothing OrElse _DirectoryDatabase.Equals(value) = False Then
                _DirectoryDatabase = value
                NotifyPropertyChanged("DirectoryDatabase")
            End If
        End Set
    End Property

    Private _CurrentUser As MyriadUser
    <Text.Json.Serialization.JsonIgnore>
    Public Property CurrentUser As MyriadUser
        Get
            Return _CurrentUser
        End Get
        Set(value As MyriadUser)
            ' Same rule as DirectoryDatabase: an empty field always accepts and notifies.
            If _CurrentUser Is Nothing OrElse _CurrentUser.Equals(value) = False Then
                _CurrentUser = value
                NotifyPropertyChanged("CurrentUser")
            End If
        End Set
    End Property

    Private _ResetAdvertBreaks As Boolean
    Public Property ResetAdvertBreaks As Boolean
        Get
            Return _ResetAdvertBreaks
        End Get
        Set(value As Boolean)
            If _ResetAdvertBreaks.Equals(value) = False Then
                _ResetAdvertBreaks = value
                NotifyPropertyChanged("ResetAdvertBreaks")
            End If
        End Set
    End Property
End Class
