' Describes a counting period for research results: a caption, a UTC start and end, an optional
' error message, and the inclusive number of days spanned. Setters store a value only when it
' differs and then notify through NotifyPropertyChanged, which stays silent while
' InhibitNotifyEvents is True. Changing ErrorText also announces the derived HasError, so
' listeners re-read both.
Option Explicit On
Option Infer Off

Imports System.ComponentModel

Namespace Research


    Public Class ResearchCountBase
        Implements INotifyPropertyChanged

#Region "  Events  "


        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged


#End Region


#Region "  Constructor  "


#End Region


#Region "  Private Properties  "


        ''' <summary>
        ''' While True, setters still store values but no PropertyChanged event is raised; code in
        ''' the same assembly can set it to fill several properties quietly.
        ''' </summary>
        Friend InhibitNotifyEvents As Boolean
        Private _Caption As String
        Private _PeriodStartUtc As Date
        Private _PeriodEndUtc As Date
        Private _ErrorText As String


#End Region


#Region "  Public Properties  "


        Public Property Caption As String
            Get
                Return _Caption
            End Get
            Set(ByVal value As String)
                ' A Nothing caption always accepts and notifies, even for another Nothing.
                If _Caption Is Nothing OrElse Not _Caption.Equals(value) Then
                    _Caption = value
                    NotifyPropertyChanged("Caption")
                End If
            End Set
        End Property


        Public Property PeriodStartUtc As Date
            Get
                Return _PeriodStartUtc
            End Get
            Set(ByVal value As Date)
                ' Ticks-only comparison: a value differing only in Kind is not stored.
                If Not _PeriodStartUtc.Equals(value) Then
                    _PeriodStartUtc = value
                    NotifyPropertyChanged("PeriodStartUtc")
                End If
            End Set
        End Property


        Public Property PeriodEndUtc As Date
            Get
                Return _PeriodEndUtc
            End Get
            Set(ByVal value As Date)
                If Not _PeriodEndUtc.Equals(value) Then
                    _PeriodEndUtc = value
                    NotifyPropertyChanged("PeriodEndUtc")
                End If
            End Set
        End Property


        Public Function GetPeriodDays() As Integer
            ' TimeSpan.Days truncates to whole days before adding 1, so midnight of day 1 to noon
            ' of day 3 gives 2 + 1 = 3, equal start and end give 1, and an end one day before the
            ' start gives 0.
            Return (PeriodEndUtc - PeriodStartUtc).Days + 1
        End Function


        Public Property ErrorText As String
            Get
                Return _ErrorText
            End Get
            Set(ByVal value As String)
                If _ErrorText Is Nothing OrElse Not _ErrorText.Equals(value) Then
                    _ErrorText = value
                    NotifyPropertyChanged("ErrorText")
                    ' HasError has no setter of its own, so announcing it here keeps bound error
                    ' indicators current.
                    NotifyPropertyChanged("HasError")
                End If
            End Set
        End Property


        Public ReadOnly Property HasError As Boolean
            Get
                ' Nothing and an empty string both count as no error.
                Return Not String.IsNullOrEmpty(ErrorText)
            End Get
        End Property


#End Region


#Region "  Protected & Internal Properties  "


#End Region


#Region "  Private Methods  "


#End Region


#Region "  Public Methods  "


#End Region


#Region "  Protected & Internal Methods  "


        Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
            ' Checked before raising so that every setter, including ErrorText's two
            ' notifications, is muted by one flag.
            If InhibitNotifyEvents Then Return
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub


#End Region


    End Class


End Namespace
