' WPF dialog for editing the kick and shuffle deck shift settings of one station attribute. On
' load it reads both shift sets from the schedule storage at the same time, creating empty ones
' keyed to the attribute when none exist, and exposes them through change-notifying properties for
' binding. Mouse handling on the shuffles grid sets a whole selection of cells to one value,
' picked by inverting the cell where the press started. OK writes both sets at the same time and
' closes the dialog only when both writes report success.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Input
Imports GaldeLio.Common6
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadDatabaseCore6.Media
Imports GaldeLio.MyriadMediaEngineCore6

Namespace Media

Partial Public Class MediaDeckShiftsWindow : Implements INotifyPropertyChanged

    Private ReadOnly _WindowWatcher As New WindowWatcher(Me)

    ''' <summary>
    ''' Set once in the constructor and used by both the load and the save; when it is Nothing,
    ''' loading is skipped.
    ''' </summary>
    Private _Database As MyriadDatabase

    Public Sub New(database As MyriadDatabase, stationInfo As StationInfoViewModel, attribute As StationAttribute)

        ' This call is required by the designer.
        InitializeComponent()

        _Database = database
        Me.Attribute = attribute
        Me.StationInfoViewModel = stationInfo

        ' Null station names and descriptions become empty strings, so the formatted title never
        ' carries a missing argument.
        Me.Title = String.Format(My.Resources.DatabaseResources.ValueCategoryKicksShufflesText, If(Me.StationInfoViewModel.Model.StationName, ""), If(attribute.Description, ""))

    End Sub

    Protected Overrides Sub OnSourceInitialized(e As EventArgs)
        ' Runs once the window's native handle exists, and hooks the background only when the dark
        ' theme is active.
        If TelerikMethods.Current.IsDarkTheme Then
            BackgroundColourManager.HookWindowForBackground(Me)
        End If
    End Sub

    Private Sub MediaDeckWindow_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
    End Sub

    Private _Attribute As StationAttribute
    Public Property Attribute As StationAttribute
        Get
            Return Me._Attribute
        End Get
        Set
            ' A Nothing backing field always accepts the new value; otherwise an equal value is
            ' ignored and no PropertyChanged is raised. The same pattern is used in the setters
            ' that follow.
            If Me._Attribute Is Nothing OrElse Not Me._Attribute.Equals(Value) Then
                Me._Attribute = value
                Me.NotifyPropertyChanged("Attribute")
            End If
        End Set
    End Property

    Private _StationInfoViewModel As StationInfoViewModel
    Public Property StationInfoViewModel As StationInfoViewModel
        Get
            Return Me._StationInfoViewModel
        End Get
        Set
            If Me._StationInfoViewModel Is Nothing OrElse Not Me._StationInfoViewModel.Equals(Value) Then
                Me._StationInfoViewModel = value
                Me.NotifyPropertyChanged("StationInfoViewModel")
            End If
        End Set
    End Property

    Private _Shuffles As CategoryDeckShifts
    Public Property Shuffles As CategoryDeckShifts
        Get
            Return Me._Shuffles
        End Get
        Set
            If Me._Shuffles Is Nothing OrElse Not Me._Shuffles.Equals(Value) Then
                Me._Shuffles = value
                Me.NotifyPropertyChanged("Shuffles")
            End If
        End Set
    End Property

    Private _Kicks As CategoryDeckShifts
    Public Property Kicks As CategoryDeckShifts
        Get
            Return Me._Kicks
        End Get
        Set
            If Me._Kicks Is Nothing OrElse Not Me._Kicks.Equals(Value) Then
                Me._Kicks = value
                Me.NotifyPropertyChanged("Kicks")
            End If
        End Set
    End Property


#Region "INotifyPropertyChanged interface"

    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)

        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))

    End Sub

    Public Event PropertyChanged(ByVal sender As Object, ByVal e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

#End Region

    ''' <summary>
    ''' Holds, between press and release, whether the pressed cell had a nonzero count; Nothing
    ''' means no qualifying cell was pressed, for example on a header click.
    ''' </summary>
    Private _ShufflesCellDownValue As Boolean? = Nothing

    ''' <summary>
    ''' Records the state of the pressed cell only for display columns 0 to 23 whose row is a
    ''' DeckShiftPerDaySettings, which matches the columns the mouse-up handler edits.
    ''' </summary>
    Private Sub ShufflesCell_PreviewMouseDown(sender As Object, e As MouseButtonEventArgs)
        If (TypeOf sender Is DataGridCell) Then
            Dim cell = DirectCast(sender, DataGridCell)
            Dim column As DataGridColumn = cell.Column
            If Not (column Is Nothing) Then
                Dim columnNum As Integer = column.DisplayIndex
                If ModGeneral.IsInRange(columnNum, 0, 23) Then
                    Dim channelDayData As GaldeLio.MyriadDatabaseCore6.Media.DeckShiftPerDaySettings = TryCast(cell.DataContext, GaldeLio.MyriadDatabaseCore6.Media.DeckShiftPerDaySettings)
                    If Not (channelDayData Is Nothing) Then
                        Me._ShufflesCellDownValue = (channelDayData.ItemCount(columnNum) <> 0)

                        'done here!
                        cell = Nothing
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub ShufflesGrid_PreviewMouseUp(sender As Object, e As MouseButtonEventArgs) Handles ShufflesGrid.PreviewMouseUp

        Dim columnHeader = TryCast(e?.OriginalSource, DataGridColumnHeader)
        ' A click on a column header selects that column's cell in every row, so the toggle below
        ' applies to the whole column.
        If columnHeader IsNot Nothing Then

            'Clear existing selection
            Me.ShufflesGrid.SelectedCells.Clear()

            For Each item In Me.ShufflesGrid.Items
                Me.ShufflesGrid.SelectedCells.Add(New DataGridCellInfo(item, columnHeader.Column))
            Next

        End If


        Dim newVal As Integer? = Nothing
        If Me._ShufflesCellDownValue IsNot Nothing Then
            ' Inverts the pressed cell. Example: pressing a cell with count 3 and dragging over
            ' cells holding 0 and 2 sets all three to 0.
            newVal = If(Me._ShufflesCellDownValue, 0, 1)
        End If

        ' Cleared before the loop so the next gesture starts without a recorded press.
        Me._ShufflesCellDownValue = Nothing

        For Each cell In Me.ShufflesGrid.SelectedCells
            Dim columnNum As Integer = cell.Column.DisplayIndex
            If ModGeneral.IsInRange(columnNum, 0, 23) Then
                Dim dayData As DeckShiftPerDaySettings = TryCast(cell.Item, DeckShiftPerDaySettings)
                If Not (dayData Is Nothing) Then
                    If newVal Is Nothing Then
                        ' Without a recorded press, the first qualifying selected cell decides:
                        ' its inverse becomes the value for every remaining cell. Example: for a
                        ' header click where the first row holds 0, the whole column becomes 1.
                        newVal = If(dayData.ItemCount(columnNum) = 0, 1, 0)
                    End If

                    dayData.ItemCount(columnNum) = CInt(newVal)
                End If
            End If
        Next

        ' Selection is dropped after each edit so the next press does not modify the same cells
        ' again.
        Me.ShufflesGrid.SelectedCells.Clear()

    End Sub

    Private Sub CancelButton_Click(sender As Object, e As RoutedEventArgs) Handles CancelButton.Click

        Me.DialogResult = False

    End Sub

    Private Async Sub OkButton_Click(sender As Object, e As RoutedEventArgs) Handles OkButton.Click

        ' Both writes run at the same time, and the result array holds one flag per write.
        Dim success As Boolean() = Await Task.WhenAll(Me._Database.ScheduleStorage.WriteDeckShiftsAsync(Me.Kicks, False), Me._Database.ScheduleStorage.WriteDeckShiftsAsync(Me.Shuffles, False))
        ' If any write fails, DialogResult stays unset and the window remains open, so the user
        ' can retry or cancel.
        If Not success.Any(Function(r) (Not r)) Then
            Me.DialogResult = True
        End If


    End Sub

    Private Async Sub MediaDeckWindow_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded

        ' Culture and control-box changes happen before the data is loaded.
        Call HelperWpf.SetFrameworkElementCulture(Me)
        Call HelperWpf.RemoveWindowControlBoxes(Me)

        'Get data once window loaded
        Await Me.LoadFromDatabaseAsync()

    End Sub

    Private Async Function LoadFromDatabaseAsync() As Task

        ' If there is no database or no attribute, Kicks and Shuffles stay Nothing.
        If Me._Database IsNot Nothing AndAlso Me.Attribute IsNot Nothing Then
            ' The wait cursor covers both reads and is restored when the Using block ends,
            ' including on an exception.
            Using New WaitCursor

                Dim attrib = Me.Attribute

                Dim kickTask = Me._Database.ScheduleStorage.ReadDeckShiftsAsync(attrib.StationId, attrib.ItemType, attrib.AttributeNumber, ShiftTypeEnum.Kicks, False)
                Dim shuffleTask = Me._Database.ScheduleStorage.ReadDeckShiftsAsync(attrib.StationId, attrib.ItemType, attrib.AttributeNumber, ShiftTypeEnum.Shuffles, False)
                Await Task.WhenAll(kickTask, shuffleTask)

                ' Only the first returned record is used. When none exists, a new record carries
                ' the station, item type, category and shift type, so saving creates settings for
                ' this attribute.
                Dim kicks As CategoryDeckShifts = kickTask.Result.FirstOrDefault
                If kicks Is Nothing Then
                    kicks = New CategoryDeckShifts() With {
                        .StationId = attrib.StationId,
                        .ItemType = attrib.ItemType,
                        .CategoryNumber = attrib.AttributeNumber,
                        .ShiftType = ShiftTypeEnum.Kicks
                    }
                End If
                Me.Kicks = kicks

                ' Mirrors the kicks fallback, with the shift type set to Shuffles.
                Dim shuffles As CategoryDeckShifts = shuffleTask.Result.FirstOrDefault
                If shuffles Is Nothing Then
                    shuffles = New CategoryDeckShifts() With {
                        .StationId = attrib.StationId,
                        .ItemType = attrib.ItemType,
                        .CategoryNumber = attrib.AttributeNumber,
                        .ShiftType = ShiftTypeEnum.Shuffles
                    }
                End If
                Me.Shuffles = shuffles

            End Using
        End If

    End Function

End Class
End Namespace
