Imports System.ComponentModel

Namespace HistoryUi
    ''' <summary>
    ''' The Directory's history search: the areas and events to pick from, and the events found.
    ''' </summary>
    Public Class DirectoryHistoryViewModel
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
        Protected Friend Sub NotifyPropertyChanged(propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub

        Public Sub New(directoryDb As DirectoryDatabase)
            DirectoryDatabase = directoryDb
        End Sub

        Public ReadOnly Property DirectoryDatabase As DirectoryDatabase
        Public ReadOnly Property SearchCommand As New Prism.Commands.DelegateCommand(AddressOf SearchDirectory)
        Public Property SearchParams As New EventsSearchParams With {.StartDate = Date.Today.AddDays(-7), .EndDate = Date.Today.AddDays(1)}

        Private _Applications As New List(Of BrComboBoxItem)
        Public Property Applications As List(Of BrComboBoxItem)
            Get
                Return _Applications
            End Get
            Set(value As List(Of BrComboBoxItem))
                _Applications = value
                NotifyPropertyChanged(NameOf(Applications))
            End Set
        End Property

        Private _Events As New List(Of BrComboBoxItem)
        Public Property Events As List(Of BrComboBoxItem)
            Get
                Return _Events
            End Get
            Set(value As List(Of BrComboBoxItem))
                _Events = value
                NotifyPropertyChanged(NameOf(Events))
            End Set
        End Property

        Public Property ApplicationArea As BrComboBoxItem
            Get
                Return SearchParams.ApplicationArea
            End Get
            Set(value As BrComboBoxItem)
                SearchParams.ApplicationArea = value
                SearchParams.LogEvent = Nothing
                NotifyPropertyChanged(NameOf(ApplicationArea))
                ReadEventsAsync()
            End Set
        End Property

        Public Property LogEvent As BrComboBoxItem
            Get
                Return SearchParams.LogEvent
            End Get
            Set(value As BrComboBoxItem)
                SearchParams.LogEvent = value
                NotifyPropertyChanged(NameOf(LogEvent))
            End Set
        End Property

        Private _SearchResults As New List(Of EventItemViewModel)
        Public Property SearchResults As List(Of EventItemViewModel)
            Get
                Return _SearchResults
            End Get
            Set(value As List(Of EventItemViewModel))
                _SearchResults = value
                NotifyPropertyChanged(NameOf(SearchResults))
            End Set
        End Property

        ''' <summary>
        ''' Fills the application areas to pick from; the first entry (key -1) means any.
        ''' </summary>
        Public Async Function InitialiseAsync() As Task
            Dim areas = Await DirectoryDatabase.ReadRegisteredApplicationAreasAsync(True)
            Applications = ToItems(areas)
        End Function

        Private Async Sub ReadEventsAsync()
            If SearchParams.ApplicationArea Is Nothing OrElse SearchParams.ApplicationArea.Key < 0 Then
                Events = ToItems(Nothing)
            Else
                Events = ToItems(Await DirectoryDatabase.ReadRegisteredEventsAsync(SearchParams.ApplicationArea.Key, True))
            End If
        End Sub

        Private Shared Function ToItems(pairs As List(Of KeyValuePair(Of Integer, String))) As List(Of BrComboBoxItem)
            Dim items As New List(Of BrComboBoxItem) From {New BrComboBoxItem With {.Key = -1, .Value = GaldeLio.Localisation.My.Resources.GeneralResources.AllText}}
            If pairs IsNot Nothing Then items.AddRange(pairs.Select(Function(p) New BrComboBoxItem With {.Key = p.Key, .Value = p.Value}))
            Return items
        End Function

        Public Async Sub SearchDirectory()
            SearchResults = Await DirectoryDatabase.ReadEventsDisplayAsync(SearchParams, False)
        End Sub
    End Class
End Namespace
