''' <summary>
''' Keeps the last import and export paths and filter indexes, plus five dashboard display switches.
''' The dashboard switches share one pattern: a setter returns early when the value is unchanged,
''' and otherwise stores it and raises PropertyChanged under the property's own name.
''' GetPreferenceMetrics reports only the dashboard switches to the caller, as text.
''' </summary>
Public Class LogItemPreferences
    Inherits PreferencesBase

    ''' <summary>
    ''' These four are plain auto-properties, so changing them raises no PropertyChanged. The paths
    ''' start empty and the filter indexes start at 1.
    ''' </summary>
    Public Property LastExportPath As String = ""
    Public Property LastImportPath As String = ""
    Public Property LastImportFilterIndex As Integer = 1
    Public Property LastExportFilterIndex As Integer = 1

#Region " Dashboard Colour Options"

    Private _DashboardShowAlbumTitle As Boolean
    Public Property DashboardShowAlbumTitle As Boolean
        Get
            Return _DashboardShowAlbumTitle
        End Get
        Set(value As Boolean)
            If _DashboardShowAlbumTitle.Equals(value) Then Return
            _DashboardShowAlbumTitle = value
            NotifyPropertyChanged("DashboardShowAlbumTitle")
        End Set
    End Property

    Private _DashboardFillEntireItemWithColor As Boolean
    Public Property DashboardFillEntireItemWithColor As Boolean
        Get
            Return _DashboardFillEntireItemWithColor
        End Get
        Set(value As Boolean)
            If _DashboardFillEntireItemWithColor.Equals(value) Then Return
            _DashboardFillEntireItemWithColor = value
            NotifyPropertyChanged("DashboardFillEntireItemWithColor")
        End Set
    End Property

    ''' <summary>
    ''' Item-type colours is the only dashboard switch that starts True. Album title and
    ''' fill-entire-item start False from the Boolean default.
    ''' </summary>
    Private _DashboardShowItemTypeColors As Boolean = True
    Public Property DashboardShowItemTypeColors As Boolean
        Get
            Return _DashboardShowItemTypeColors
        End Get
        Set(value As Boolean)
            ' Uses = rather than Equals, which gives the same result for a Boolean.
            If _DashboardShowItemTypeColors = value Then Return
            _DashboardShowItemTypeColors = value
            NotifyPropertyChanged("DashboardShowItemTypeColors")
        End Set
    End Property

    Private _DashboardShowCustomColors As Boolean = False
    Public Property DashboardShowCustomColors As Boolean
        Get
            Return _DashboardShowCustomColors
        End Get
        Set(value As Boolean)
            If _DashboardShowCustomColors.Equals(value) Then Return
            _DashboardShowCustomColors = value
            NotifyPropertyChanged("DashboardShowCustomColors")
        End Set
    End Property

    Private _DashboardShowCategoryColors As Boolean = False
    Public Property DashboardShowCategoryColors As Boolean
        Get
            Return _DashboardShowCategoryColors
        End Get
        Set(value As Boolean)
            If _DashboardShowCategoryColors.Equals(value) Then Return
            _DashboardShowCategoryColors = value
            NotifyPropertyChanged("DashboardShowCategoryColors")
        End Set
    End Property
#End Region

    Public Overrides Sub GetPreferenceMetrics(props As Dictionary(Of String, String), metrics As Dictionary(Of String, Double))
        ' Each Boolean is converted implicitly to the text True or False as it is added. Add
        ' throws ArgumentException if props already holds any of these five keys. Metrics is not
        ' written.
        props.Add("DashboardShowAlbumTitle", Me.DashboardShowAlbumTitle)
        props.Add("DashboardFillEntireItemWithColor", Me.DashboardFillEntireItemWithColor)
        props.Add("DashboardShowItemTypeColors", Me.DashboardShowItemTypeColors)
        props.Add("DashboardShowCustomColors", Me.DashboardShowCustomColors)
        props.Add("DashboardShowCategoryColors", Me.DashboardShowCategoryColors)
    End Sub
End Class
