Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports System.Threading
Imports System.Windows.Controls
Imports System.Windows.Data
Imports GaldeLio.MyriadDatabaseCore6.Reports

Namespace Reports

    ''' <summary>
    ''' Shows one report: runs its work when the window opens, lists the results in the grid the
    ''' caller gave columns to, and prints them through the report's print columns.
    ''' </summary>
    Public Class ReportWindow
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
        Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub

        Private ReadOnly _ResultsLock As New Object
        Private _Cts As CancellationTokenSource

        Public Sub New(report As ReportBase)

            ' This call is required by the designer.
            InitializeComponent()

            _Report = report
            ' The report may add its rows from a worker thread.
            BindingOperations.EnableCollectionSynchronization(Results, _ResultsLock)
            ResultsRadGrid.ShowGroupPanel = report.ShowGroupBy
            If report.ShowAlternatingRowColors Then
                ResultsRadGrid.AlternationCount = 2
                ResultsGrid.AlternationCount = 2
            End If
        End Sub

        Public ReadOnly Property Report As ReportBase
            Get
                Return _Report
            End Get
        End Property
        Private ReadOnly _Report As ReportBase

        Public ReadOnly Property Results As New ObservableCollection(Of ReportItem)

        Public ReadOnly Property ResultsCount As Integer
            Get
                Return Results.Count
            End Get
        End Property

        Public Property IsPrintable As Boolean
            Get
                Return _IsPrintable
            End Get
            Set(value As Boolean)
                If Not _IsPrintable.Equals(value) Then
                    _IsPrintable = value
                    PrintButton.Visibility = If(value, Visibility.Visible, Visibility.Collapsed)
                    NotifyPropertyChanged(NameOf(IsPrintable))
                End If
            End Set
        End Property
        Private _IsPrintable As Boolean = True

        ''' <summary>
        ''' Setting a caption shows the results' first (or second) column under it.
        ''' </summary>
        Public Property FirstColumnCaption As String
            Get
                Return _FirstColumnCaption
            End Get
            Set(value As String)
                _FirstColumnCaption = value
                SetCaptionColumn(0, value, NameOf(ReportItem.FirstColumn))
            End Set
        End Property
        Private _FirstColumnCaption As String

        Public Property SecondColumnCaption As String
            Get
                Return _SecondColumnCaption
            End Get
            Set(value As String)
                _SecondColumnCaption = value
                SetCaptionColumn(1, value, NameOf(ReportItem.SecondColumn))
            End Set
        End Property
        Private _SecondColumnCaption As String

        Private Sub SetCaptionColumn(index As Integer, caption As String, fieldName As String)
            Dim column = ResultsRadGrid.Columns.OfType(Of Telerik.Windows.Controls.GridViewDataColumn).FirstOrDefault(Function(c) TypeOf c.DataMemberBinding Is Binding AndAlso CType(c.DataMemberBinding, Binding).Path?.Path = fieldName)
            If column Is Nothing Then
                column = New Telerik.Windows.Controls.GridViewDataColumn With {.DataMemberBinding = New Binding(fieldName)}
                ResultsRadGrid.Columns.Insert(Math.Min(index, ResultsRadGrid.Columns.Count), column)
            End If
            column.Header = caption
        End Sub

        ''' <summary>
        ''' A grid of hours (a day a row, an hour a cell) shown in the cell grid, not the list.
        ''' </summary>
        Public Property HourGridMode As Boolean
            Get
                Return _HourGridMode
            End Get
            Set(value As Boolean)
                If _HourGridMode <> value Then
                    _HourGridMode = value
                    If value Then ResultsRadGrid.Columns.Clear()
                    NotifyPropertyChanged(NameOf(HourGridMode))
                End If
            End Set
        End Property
        Private _HourGridMode As Boolean

        Private Async Sub ReportWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
            _Cts = New CancellationTokenSource
            ReportProgressBar.Visibility = Visibility.Visible
            Try
                Await _Report.CreateReportWorkAsync(Results, New ProgressClass, _Cts.Token)
            Catch ex As OperationCanceledException
                Return
            Catch ex As Exception
                MessageBox.Show(Me, ex.Message, Title, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Finally
                ReportProgressBar.Visibility = Visibility.Collapsed
                NotifyPropertyChanged(NameOf(ResultsCount))
            End Try
        End Sub

        ''' <summary>
        ''' The host's way of opening a result row (a media item, a log hour...); a double-click on a
        ''' row hands the row and this report to it. Without one, rows open nothing.
        ''' </summary>
        Public Property OpenReportItemDelegate As IAppCallback.OpenReportItemMethod

        Private Sub ResultsGrid_MouseDoubleClick(sender As Object, e As Input.MouseButtonEventArgs) Handles ResultsRadGrid.MouseDoubleClick, ResultsGrid.MouseDoubleClick
            Dim item = TryCast(If(sender Is ResultsRadGrid, ResultsRadGrid.SelectedItem, ResultsGrid.SelectedItem), ReportItem)
            If item Is Nothing OrElse OpenReportItemDelegate Is Nothing Then Return
            OpenReportItemDelegate.Invoke(Me, New IAppCallback.OpenReportItemEventArgs With {.ReportOrigin = _Report, .Item = item})
        End Sub

        Private Sub ReportWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
            _Cts?.Cancel()
        End Sub

        Private Sub CloseButton_Click(sender As Object, e As RoutedEventArgs) Handles CloseButton.Click
            Close()
        End Sub

        Private Sub PrintButton_Click(sender As Object, e As RoutedEventArgs) Handles PrintButton.Click
            Dim columns = _Report.GetPrintColumns
            Dim values = _Report.GetPrintRowValues(Results)
            ' Reports without print columns have nothing to lay out.
            If columns Is Nothing OrElse values Is Nothing Then Return
            Dim dialog As New PrintDialog
            If dialog.ShowDialog <> True Then Return
            Dim paginator As New DynamicGridPaginator(columns, values, _Report.DisplayTitle, New Size(dialog.PrintableAreaWidth, dialog.PrintableAreaHeight), Nothing)
            paginator.CreatePages()
            dialog.PrintDocument(paginator, _Report.DisplayTitle)
        End Sub

    End Class

End Namespace
