Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Threading
Imports GaldeLio.MyriadMediaEngineCore6.PlayHistory
Imports Prism.Commands

Namespace Reports
    ''' <summary>
    ''' Behind PlayLogsReportWindow: the play log filters, the search that reads them and the
    ''' play logs found.
    ''' </summary>
    Public Class PlayLogReportViewModel
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
        Protected Friend Sub NotifyPropertyChanged(propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub

        Public Sub New(database As MyriadDatabase)
            _MyriadDatabase = database
            _SearchCommand = New DelegateCommand(AddressOf SearchAsync, Function() Not IsBusy AndAlso _MyriadDatabase IsNot Nothing)
        End Sub

        Public ReadOnly Property MyriadDatabase As MyriadDatabase
            Get
                Return _MyriadDatabase
            End Get
        End Property
        Private ReadOnly _MyriadDatabase As MyriadDatabase

        Public ReadOnly Property SearchParams As New IPlayLog.ReadDisplayItemsParams

        Public Property Results As ObservableCollection(Of PlayLogItemViewModel)
            Get
                Return _Results
            End Get
            Set(value As ObservableCollection(Of PlayLogItemViewModel))
                _Results = value
                NotifyPropertyChanged("Results")
            End Set
        End Property
        Private _Results As New ObservableCollection(Of PlayLogItemViewModel)

        Public Property IsBusy As Boolean
            Get
                Return _IsBusy
            End Get
            Set(value As Boolean)
                If Not _IsBusy.Equals(value) Then
                    _IsBusy = value
                    NotifyPropertyChanged("IsBusy")
                    _SearchCommand.RaiseCanExecuteChanged()
                End If
            End Set
        End Property
        Private _IsBusy As Boolean

        Public ReadOnly Property SearchCommand As DelegateCommand
            Get
                Return _SearchCommand
            End Get
        End Property
        Private ReadOnly _SearchCommand As DelegateCommand

        ''' <summary>
        ''' Reads the play logs that SearchParams selects. A failed read (Nothing) leaves the list
        ''' empty.
        ''' </summary>
        Private Async Sub SearchAsync()
            IsBusy = True
            Try
                Dim found = Await _MyriadDatabase.PlayLog.ReadDisplayItemsAsync(SearchParams, CancellationToken.None, False)
                Results = New ObservableCollection(Of PlayLogItemViewModel)(If(found, New List(Of PlayLogItemViewModel)))
            Finally
                IsBusy = False
            End Try
        End Sub

    End Class
End Namespace
