' Keeps the log item last selected in a station's log view and tells listeners when it is set.
' Outside code must use SetLastLogViewSelectedItem, because the property setter is private.
Option Explicit On
Option Strict On
Imports GaldeLio.MyriadDatabaseCore6.Logs
Imports System.ComponentModel

Namespace Stations

    Public Class StationRecentInformation
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
        Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub

#Region "Latest accessed log parameters"

        Private _LastLogViewSelectedItem As LogItem
        Public Property LastLogViewSelectedItem() As LogItem
            Get
                Return _LastLogViewSelectedItem
            End Get
            Private Set(ByVal value As LogItem)
                If _LastLogViewSelectedItem Is Nothing OrElse Not _LastLogViewSelectedItem.Equals(value) Then
                    _LastLogViewSelectedItem = value
                    NotifyPropertyChanged("LastLogViewSelectedItem")
                End If
            End Set
        End Property

        Public Sub SetLastLogViewSelectedItem(item As LogItem)
            LastLogViewSelectedItem = item
            ' PropertyChanged fires only when the item actually changes.
            ' LastLogViewSelectedItemChanged fires on every call, even when the same item or
            ' Nothing is set again.
            RaiseEvent LastLogViewSelectedItemChanged(Me, _LastLogViewSelectedItem)
        End Sub

        Public Event LastLogViewSelectedItemChanged(sender As StationRecentInformation, item As LogItem)

#End Region

    End Class

End Namespace
