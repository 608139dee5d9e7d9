' Lays out a list of string rows as tables across fixed-size WPF pages for printing, and defines a
' schedule element for a dated clock assignment set. CreatePages must run before the paginator is
' used. It loads the page template once per page and fills each page's ResultsGrid with a bold
' header row and then data rows. It starts a new page whenever the next row would not fit between
' the template's header and page-number footer. Finally it numbers every page against the total.
' GetPage and PageCount only read the page list that CreatePages fills. ClockAssignmentSetInfo
' raises PropertyChanged on each real value change, and stores its start and end times in JSON
' through private nullable wrappers so that DateTime.MinValue means no date.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Documents
Imports System.Windows.Media
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.Schedule
Imports Newtonsoft.Json

Public Class DynamicGridPaginator
    Inherits DocumentPaginator

    ''' <summary>
    ''' Applied by addHeaderRow to every page's ResultsGrid; the two brushes below are assigned as
    ''' the same instances to every header cell and every even data cell.
    ''' </summary>
    Public Property ResultsGridMargin As Thickness = New Thickness(20)
    Public Property TableHeaderBackground As SolidColorBrush = New SolidColorBrush(Colors.LightGray)
    Public Property AlternatingRowBackground As SolidColorBrush = New SolidColorBrush(Color.FromRgb(238, 238, 238))

    ''' <summary>
    ''' Filled only by CreatePages and cleared at its start, so calling it again rebuilds the pages
    ''' from the current data and size.
    ''' </summary>
    Private _pages As New List(Of DocumentPage)
    Private _columns As List(Of ColumnDef)
    Private _values As List(Of List(Of String))
    Private _title As String
    Private _pageTemplate As DataTemplate
    Private _PageSize As Size

    Public Sub New(columns As List(Of ColumnDef), values As List(Of List(Of String)), title As String, pageSize As Size, pageTemplate As DataTemplate)
        _columns = columns
        _values = values
        _title = title
        _pageTemplate = pageTemplate
        Me.PageSize = pageSize
    End Sub

    ''' <summary>
    ''' Pages are built all at once by CreatePages rather than on demand, so the count is final
    ''' whenever it is read; before CreatePages runs it is 0.
    ''' </summary>
    Public Overrides ReadOnly Property IsPageCountValid As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property PageCount As Integer
        Get
            Return _pages.Count
        End Get
    End Property

    Public Overrides Property PageSize As Size
        Get
            Return _PageSize
        End Get
        Set(value As Size)
            _PageSize = value
        End Set
    End Property

    Public Overrides ReadOnly Property Source As IDocumentPaginatorSource
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Any number out of range, including every number before CreatePages has run, yields
    ''' DocumentPage.Missing instead of throwing.
    ''' </summary>
    Public Overrides Function GetPage(pageNumber As Integer) As DocumentPage
        If pageNumber < 0 Or pageNumber >= PageCount Then
            Return DocumentPage.Missing
        Else
            Return _pages(pageNumber)
        End If
    End Function

    ''' <summary>
    ''' The template's root must be a Grid that names TitleTextBlock, ResultsGrid and
    ''' PageNumberTextBlock; HeaderStackPanel is optional. If either columns or values is Nothing or
    ''' empty, no page is produced and PageCount stays 0.
    ''' </summary>
    Public Sub CreatePages()
        Dim pageGrids As List(Of Grid)
        _pages.Clear()

        If _columns IsNot Nothing AndAlso _columns.Count <> 0 AndAlso _values IsNot Nothing AndAlso _values.Count <> 0 Then
            pageGrids = New List(Of Grid)

            ' Each call loads a fresh copy of the template and sizes it to PageSize. It sets the
            ' title, then measures and arranges the copy so its DesiredSize can be used by the
            ' later measurements. It appends the copy to pageGrids, whose order becomes the page
            ' order.
            Dim createPageGrid As Func(Of Grid) = Function()
                                                      Dim newPageGrid As Grid = CType(_pageTemplate.LoadContent(), Grid)
                                                      newPageGrid.Width = PageSize.Width
                                                      newPageGrid.Height = PageSize.Height
                                                      CType(newPageGrid.FindName("TitleTextBlock"), TextBlock).Text = _title
                                                      newPageGrid.Measure(PageSize)
                                                      newPageGrid.Arrange(New Rect(0, 0, newPageGrid.Width, newPageGrid.Height))
                                                      pageGrids.Add(newPageGrid)
                                                      Return newPageGrid
                                                  End Function

            ' Puts the captions in Auto-height row 0 and creates one column definition per
            ' ColumnDef width; it runs once per page, so every page repeats the header and data
            ' rows start at row 1.
            Dim addHeaderRow As Action(Of Grid) = Sub(theRowGrid As Grid)
                                                      theRowGrid.RowDefinitions.Add(New RowDefinition() With {.Height = GridLength.Auto})
                                                      theRowGrid.Margin = ResultsGridMargin
                                                      For columnIndex As Integer = 0 To _columns.Count - 1
                                                          Dim column As ColumnDef = _columns(columnIndex)
                                                          Dim headerTextBlock As New TextBlock()
                                                          headerTextBlock.Padding = New Thickness(2, 0, 0, 0)
                                                          headerTextBlock.Background = TableHeaderBackground
                                                          headerTextBlock.FontWeight = FontWeights.Bold
                                                          headerTextBlock.Text = column.Caption
                                                          theRowGrid.Children.Add(headerTextBlock)
                                                          Grid.SetColumn(headerTextBlock, columnIndex)
                                                          theRowGrid.ColumnDefinitions.Add(New ColumnDefinition() With {.Width = _columns(columnIndex).Width})
                                                      Next
                                                  End Sub

            ' Both stay 0 when the template lacks the matching element, leaving that space to the
            ' results.
            Dim headerHeight As Double
            Dim footerHeight As Double

            Dim pageGrid As Grid = createPageGrid()

            Dim headerStackPanel As StackPanel = CType(pageGrid.FindName("HeaderStackPanel"), StackPanel)
            If headerStackPanel IsNot Nothing Then
                headerStackPanel.Measure(pageGrid.DesiredSize)
                headerHeight = headerStackPanel.DesiredSize.Height
            End If

            Dim pageNumberTextBlock As TextBlock = CType(pageGrid.FindName("PageNumberTextBlock"), TextBlock)
            If pageNumberTextBlock IsNot Nothing Then
                ' Sample text for page 1 of 1 is set only to measure the footer's height; the real
                ' numbers are written at the end, once the total page count is known.
                pageNumberTextBlock.Text = String.Format(My.Resources.DatabaseResources.Page0Of1Text, 1, 1)
                pageNumberTextBlock.Measure(pageGrid.DesiredSize)
                footerHeight = pageNumberTextBlock.DesiredSize.Height
            End If

            ' Height left for the results, taken from the first page and reused for all pages
            ' because they share one template and size; e.g. a page 1056 high with an 80 header
            ' and a 20 footer leaves 956.
            Dim availableSize As New Size(pageGrid.DesiredSize.Width, pageGrid.DesiredSize.Height - headerHeight - footerHeight)

            Dim resultsGrid As Grid = CType(pageGrid.FindName("ResultsGrid"), Grid)
            addHeaderRow(resultsGrid)

            ' Next grid row to fill with data; row 0 holds the captions.
            Dim rowIndex As Integer = 1

            ' valueRow counts from 1, so the 2nd, 4th and later even rows get
            ' AlternatingRowBackground.
            For valueRow As Integer = 1 To _values.Count
                Dim maxHeight As Double = 0
                Dim rowTextBlocks As New List(Of TextBlock)
                Dim rowValues As List(Of String) = _values(valueRow - 1)

                ' Alignment is looked up in _columns by position, so each row must hold no more
                ' values than there are columns.
                For valueColumn As Integer = 1 To rowValues.Count
                    Dim cellTextBlock As New TextBlock()
                    cellTextBlock.Padding = New Thickness(5)
                    cellTextBlock.Text = rowValues(valueColumn - 1)
                    cellTextBlock.TextWrapping = TextWrapping.Wrap
                    cellTextBlock.TextAlignment = _columns(valueColumn - 1).Alignment
                    If valueRow Mod 2 = 0 Then
                        cellTextBlock.Background = AlternatingRowBackground
                    End If
                    Grid.SetColumn(cellTextBlock, valueColumn - 1)
                    ' Each cell is measured before it is added, so the height of the row's tallest
                    ' wrapped cell is known before the fit check.
                    cellTextBlock.Measure(pageGrid.DesiredSize)
                    If cellTextBlock.DesiredSize.Height > maxHeight Then
                        maxHeight = cellTextBlock.DesiredSize.Height
                    End If
                    rowTextBlocks.Add(cellTextBlock)
                Next

                ' The grid is remeasured with the rows placed so far. A new page starts if the
                ' next row would come within 30 units of the available height. E.g. available 956,
                ' grid 900 and tallest cell 40 gives 940 > 926, so the row goes to a fresh page.
                ' The fresh page is not checked again, so a row is always placed.
                resultsGrid.Measure(pageGrid.DesiredSize)
                If resultsGrid.DesiredSize.Height + maxHeight > availableSize.Height - 30 Then
                    pageGrid = createPageGrid()
                    resultsGrid = CType(pageGrid.FindName("ResultsGrid"), Grid)
                    addHeaderRow(resultsGrid)
                    ' The moved row goes directly under the new page's header.
                    rowIndex = 1
                End If

                ' One Auto-height row per data row, matching rowIndex, so the row's cells share
                ' that row and it grows to the tallest cell.
                resultsGrid.RowDefinitions.Add(New RowDefinition() With {.Height = GridLength.Auto})
                For Each rowTextBlock As TextBlock In rowTextBlocks
                    Grid.SetRow(rowTextBlock, rowIndex)
                    resultsGrid.Children.Add(rowTextBlock)
                Next

                rowIndex += 1
            Next

            ' Only now is the total page count known, so each page gets its n of total text.
            ' UpdateLayout then lays out the changed footer before the grids are wrapped as pages.
            For pageIndex As Integer = 0 To pageGrids.Count - 1
                Dim currentPageGrid As Grid = pageGrids(pageIndex)
                pageNumberTextBlock = CType(currentPageGrid.FindName("PageNumberTextBlock"), TextBlock)
                pageNumberTextBlock.Text = String.Format(My.Resources.DatabaseResources.Page0Of1Text, pageIndex + 1, pageGrids.Count)
                currentPageGrid.UpdateLayout()
            Next

            ' Each page grid becomes the visual of one DocumentPage, kept in creation order.
            _pages.AddRange(pageGrids.Select(Function(g As Grid) New DocumentPage(g)))
        End If
    End Sub

    ''' <summary>
    ''' Holds one column's header caption, grid width and the text alignment used for its data
    ''' cells; header cells keep the default alignment.
    ''' </summary>
    Public Class ColumnDef

        Public Property Caption As String
        Public Property Width As GridLength
        Public Property Alignment As TextAlignment

        Public Sub New()
        End Sub

        Public Sub New(columnCaption As String, columnWidth As GridLength, columnAlignment As TextAlignment)
            Caption = columnCaption
            Width = columnWidth
            Alignment = columnAlignment
        End Sub

    End Class

End Class

''' <summary>
''' Schedule element for a clock assignment set. Its reference and name double as the element
''' reference and element name.
''' </summary>
Public Class ClockAssignmentSetInfo
    Implements INotifyPropertyChanged, IScheduleElementDateLimited

    Private _SetReference As Integer
    Private _StationId As Integer
    Private _SetName As String
    Private _IsDefault As Boolean
    ''' <summary>
    ''' Each new instance gets a fresh Guid and the current UTC time; setters or deserialization can
    ''' replace them.
    ''' </summary>
    Private _Guid As System.Guid = System.Guid.NewGuid()
    Private _LastModifiedDateTimeUtc As DateTime = DateTime.UtcNow
    Private _ItemStatus As ItemStatusFlags
    ''' <summary>
    ''' Neither flag has a setter, so this type always reports having a date range and an IsDefault
    ''' value.
    ''' </summary>
    Private _HasDateRange As Boolean = True
    Private _HasIsDefault As Boolean = True
    Private _TertiaryInformation As String
    Private _StartDateTimeUtc As DateTime
    Private _EndDateTimeUtc As DateTime

#Region "Events"

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

#End Region

    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Public Property SetReference As Integer
        Get
            Return _SetReference
        End Get
        Set(value As Integer)
            ' Each setter compares before assigning, so PropertyChanged fires only on a real
            ' change. ElementReference is also raised because it returns the same field.
            If Not _SetReference.Equals(value) Then
                _SetReference = value
                NotifyPropertyChanged("SetReference")
                NotifyPropertyChanged("ElementReference")
            End If
        End Set
    End Property

    Public ReadOnly Property ElementReference As Integer Implements IScheduleElement.ElementReference
        Get
            Return _SetReference
        End Get
    End Property

    Public Property StationId As Integer Implements IScheduleElement.StationId
        Get
            Return _StationId
        End Get
        Set(value As Integer)
            If Not _StationId.Equals(value) Then
                _StationId = value
                NotifyPropertyChanged("StationId")
            End If
        End Set
    End Property

    Public Property SetName As String
        Get
            Return _SetName
        End Get
        Set(value As String)
            ' While _SetName is Nothing, any assignment raises both notifications, since Equals
            ' cannot be called on Nothing.
            If _SetName Is Nothing OrElse Not _SetName.Equals(value) Then
                _SetName = value
                NotifyPropertyChanged("SetName")
                NotifyPropertyChanged("ElementName")
            End If
        End Set
    End Property

    Public ReadOnly Property ElementName As String Implements IScheduleElement.ElementName
        Get
            Return _SetName
        End Get
    End Property

    Public Property IsDefault As Boolean Implements IScheduleElement.IsDefault
        Get
            Return _IsDefault
        End Get
        Set(value As Boolean)
            If Not _IsDefault.Equals(value) Then
                _IsDefault = value
                NotifyPropertyChanged("IsDefault")
            End If
        End Set
    End Property

    Public Property Guid As System.Guid
        Get
            Return _Guid
        End Get
        Set(value As System.Guid)
            If Not _Guid.Equals(value) Then
                _Guid = value
                NotifyPropertyChanged("Guid")
            End If
        End Set
    End Property

    Public Property LastModifiedDateTimeUtc As DateTime
        Get
            Return _LastModifiedDateTimeUtc
        End Get
        Set(value As DateTime)
            If Not _LastModifiedDateTimeUtc.Equals(value) Then
                _LastModifiedDateTimeUtc = value
                NotifyPropertyChanged("LastModifiedDateTimeUtc")
            End If
        End Set
    End Property

    Public Property ItemStatus As ItemStatusFlags
        Get
            Return _ItemStatus
        End Get
        Set(value As ItemStatusFlags)
            If Not _ItemStatus.Equals(value) Then
                _ItemStatus = value
                NotifyPropertyChanged("ItemStatus")
            End If
        End Set
    End Property

    Public ReadOnly Property IsDeleted As Boolean Implements IScheduleElement.IsDeleted
        Get
            ' Deleted when bit &H8000 of ItemStatus is set, whatever the other bits hold.
            Return (CInt(ItemStatus) And &H8000) <> 0
        End Get
    End Property

    Public ReadOnly Property HasDateRange As Boolean Implements IScheduleElement.HasDateRange
        Get
            Return _HasDateRange
        End Get
    End Property

    Public ReadOnly Property HasIsDefault As Boolean Implements IScheduleElement.HasIsDefault
        Get
            Return _HasIsDefault
        End Get
    End Property

    Public Property SecondaryInformation As String Implements IScheduleElement.SecondaryInformation
        Get
            ' A start of DateTime.MinValue means no range and yields an empty string; otherwise
            ' both ends are shown in local time.
            If StartDateTimeUtc > DateTime.MinValue Then
                Return String.Format("{0} to {1}", StartDateTimeUtc.ToLocalTime(), EndDateTimeUtc.ToLocalTime())
            Else
                Return ""
            End If
        End Get
        Set(value As String)
        End Set
    End Property

    Public Property TertiaryInformation As String Implements IScheduleElement.TertiaryInformation
        Get
            Return _TertiaryInformation
        End Get
        Set(value As String)
            ' Unlike the other setters, this one raises no change notification.
            _TertiaryInformation = value
        End Set
    End Property

    ''' <summary>
    ''' Kept out of JSON; the private StartDateTimeUtcSerializer below writes and reads it under the
    ''' same name.
    ''' </summary>
    <JsonIgnore>
    Public Property StartDateTimeUtc As DateTime Implements IScheduleElementDateLimited.StartDateTimeUtc
        Get
            Return _StartDateTimeUtc
        End Get
        Set(value As DateTime)
            If Not _StartDateTimeUtc.Equals(value) Then
                _StartDateTimeUtc = value
                NotifyPropertyChanged("StartDateTimeUtc")
            End If
        End Set
    End Property

    ''' <summary>
    ''' An unset start (MinValue) is exposed as null, and IgnoreAndPopulate then leaves it out of
    ''' the JSON. When the key is missing on reading, null is populated, which the setter turns back
    ''' into MinValue.
    ''' </summary>
    <JsonProperty(PropertyName:="StartDateTimeUtc", DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
    Private Property StartDateTimeUtcSerializer As DateTime?
        Get
            Return If(_StartDateTimeUtc > DateTime.MinValue, New Nullable(Of DateTime)(_StartDateTimeUtc), Nothing)
        End Get
        Set(value As DateTime?)
            If value.HasValue Then
                StartDateTimeUtc = value.Value
                Return
            End If
            StartDateTimeUtc = DateTime.MinValue
        End Set
    End Property

    <JsonIgnore>
    Public Property EndDateTimeUtc As DateTime Implements IScheduleElementDateLimited.EndDateTimeUtc
        Get
            Return _EndDateTimeUtc
        End Get
        Set(value As DateTime)
            If Not _EndDateTimeUtc.Equals(value) Then
                _EndDateTimeUtc = value
                NotifyPropertyChanged("EndDateTimeUtc")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same scheme as the start: MinValue is written as an absent key and read back from one.
    ''' </summary>
    <JsonProperty(PropertyName:="EndDateTimeUtc", DefaultValueHandling:=DefaultValueHandling.IgnoreAndPopulate)>
    Private Property EndDateTimeUtcSerializer As DateTime?
        Get
            Return If(_EndDateTimeUtc > DateTime.MinValue, New Nullable(Of DateTime)(_EndDateTimeUtc), Nothing)
        End Get
        Set(value As DateTime?)
            If value.HasValue Then
                EndDateTimeUtc = value.Value
                Return
            End If
            EndDateTimeUtc = DateTime.MinValue
        End Set
    End Property

    ''' <summary>
    ''' True when this (non-default, not deleted) set's date range holds the hour; a set with no range
    ''' never applies, and an end of DateTime.MinValue leaves the range open.
    ''' </summary>
    Public Function IsApplicable(hourDateTimeUtc As DateTime) As Boolean
        If IsDefault OrElse IsDeleted OrElse StartDateTimeUtc = DateTime.MinValue Then Return False
        Return hourDateTimeUtc >= StartDateTimeUtc AndAlso (EndDateTimeUtc = DateTime.MinValue OrElse hourDateTimeUtc <= EndDateTimeUtc)
    End Function

End Class
