' Holds one data point (a caption, a play count and a local date) and tells listeners through
' PropertyChanged whenever one of those values actually changes. Each setter compares the incoming
' value with its field, stores it only when it differs, then raises the event named after that
' property, so a binding refreshes once per real change. Without a constructor, fields start as
' Nothing, 0 and the default Date.
Option Explicit On
Option Infer Off

Imports System.ComponentModel

Namespace Research


    Public Class NumberPlaysPoint
        Implements INotifyPropertyChanged

#Region "  Events  "


        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged


#End Region


#Region "  Constructor  "


#End Region


#Region "  Private Properties  "


        Private _Caption As String
        Private _TotalPlays As Integer
        Private _PointDateLocal As Date

#End Region


#Region "  Public Properties  "


        Public Property Caption As String
            Get
                Return _Caption
            End Get
            Set(ByVal value As String)
                ' While the stored caption is Nothing, any assignment, Nothing included, stores
                ' and notifies; otherwise String.Equals compares ordinally and case-sensitively,
                ' so "a" to "A" notifies.
                If _Caption Is Nothing OrElse Not _Caption.Equals(value) Then
                    _Caption = value
                    NotifyPropertyChanged("Caption")
                End If
            End Set
        End Property


        Public Property TotalPlays As Integer
            Get
                Return _TotalPlays
            End Get
            Set(ByVal value As Integer)
                If Not _TotalPlays.Equals(value) Then
                    _TotalPlays = value
                    NotifyPropertyChanged("TotalPlays")
                End If
            End Set
        End Property


        Public Property PointDateLocal As Date
            Get
                Return _PointDateLocal
            End Get
            Set(ByVal value As Date)
                ' Date.Equals compares ticks only, so a value differing just in Kind is treated as
                ' unchanged and raises nothing.
                If Not _PointDateLocal.Equals(value) Then
                    _PointDateLocal = value
                    NotifyPropertyChanged("PointDateLocal")
                End If
            End Set
        End Property


#End Region


#Region "  Protected & Internal Properties  "


#End Region


#Region "  Private Methods  "


#End Region


#Region "  Public Methods  "


#End Region


#Region "  Protected & Internal Methods  "


        ''' <summary>
        ''' Event arguments carry the given name unchecked, so it must match the property's name for
        ''' bindings to refresh.
        ''' </summary>
        Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub


#End Region


    End Class


End Namespace
