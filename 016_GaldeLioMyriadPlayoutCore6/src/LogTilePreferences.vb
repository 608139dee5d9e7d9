''' <summary>
''' Preferences for a log tile: how items are coloured and sized, the advanced view, and the media library shown beside it.
''' </summary>
Public Class LogTilePreferences
    Inherits TilePreferencesBase

    ''' <summary>
    ''' A double click on a log item opens the segue editor.
    ''' </summary>
    Private _OpenSegEditOnDoubleClick As Boolean
    Property OpenSegEditOnDoubleClick As Boolean
        Get
            Return _OpenSegEditOnDoubleClick
        End Get
        Set(value As Boolean)
            If Not _OpenSegEditOnDoubleClick.Equals(value) Then
                _OpenSegEditOnDoubleClick = value
                NotifyPropertyChanged("OpenSegEditOnDoubleClick")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Dragging over the navigation buttons moves the log view.
    ''' </summary>
    Private _EnableNavigationButtonsDragOver As Boolean = True
    Property EnableNavigationButtonsDragOver As Boolean
        Get
            Return _EnableNavigationButtonsDragOver
        End Get
        Set(value As Boolean)
            If Not _EnableNavigationButtonsDragOver.Equals(value) Then
                _EnableNavigationButtonsDragOver = value
                NotifyPropertyChanged("EnableNavigationButtonsDragOver")
            End If
        End Set
    End Property

    Private _DoubleHeight As Boolean
    Property DoubleHeight As Boolean
        Get
            Return _DoubleHeight
        End Get
        Set(value As Boolean)
            If Not _DoubleHeight.Equals(value) Then
                _DoubleHeight = value
                NotifyPropertyChanged("DoubleHeight")
            End If
        End Set
    End Property

    Private _FillEntireItemWithColor As Boolean
    Property FillEntireItemWithColor As Boolean
        Get
            Return _FillEntireItemWithColor
        End Get
        Set(value As Boolean)
            If Not _FillEntireItemWithColor.Equals(value) Then
                _FillEntireItemWithColor = value
                NotifyPropertyChanged("FillEntireItemWithColor")
            End If
        End Set
    End Property

    Private _UseItemColor As Boolean = True
    Property UseItemColor As Boolean
        Get
            Return _UseItemColor
        End Get
        Set(value As Boolean)
            If Not _UseItemColor.Equals(value) Then
                _UseItemColor = value
                NotifyPropertyChanged("UseItemColor")
            End If
        End Set
    End Property

    Private _UseCategoryColors As Boolean = True
    Property UseCategoryColors As Boolean
        Get
            Return _UseCategoryColors
        End Get
        Set(value As Boolean)
            If Not _UseCategoryColors.Equals(value) Then
                _UseCategoryColors = value
                NotifyPropertyChanged("UseCategoryColors")
            End If
        End Set
    End Property

    Private _UseCustomColors As Boolean
    Property UseCustomColors As Boolean
        Get
            Return _UseCustomColors
        End Get
        Set(value As Boolean)
            If Not _UseCustomColors.Equals(value) Then
                _UseCustomColors = value
                NotifyPropertyChanged("UseCustomColors")
            End If
        End Set
    End Property

    Private _AutoShowSmartInfo As Boolean = True
    Property AutoShowSmartInfo As Boolean
        Get
            Return _AutoShowSmartInfo
        End Get
        Set(value As Boolean)
            If Not _AutoShowSmartInfo.Equals(value) Then
                _AutoShowSmartInfo = value
                NotifyPropertyChanged("AutoShowSmartInfo")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The advanced view's column layout, a GridLayoutPreferences as JSON.
    ''' </summary>
    Private _AdvancedViewColumnLayout As String
    Property AdvancedViewColumnLayout As String
        Get
            Return _AdvancedViewColumnLayout
        End Get
        Set(value As String)
            If _AdvancedViewColumnLayout Is Nothing OrElse Not _AdvancedViewColumnLayout.Equals(value) Then
                _AdvancedViewColumnLayout = value
                NotifyPropertyChanged("AdvancedViewColumnLayout")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Hours shown in the advanced view; at least one is stored.
    ''' </summary>
    Private _AdvancedViewNumberOfHours As Integer = 1
    Property AdvancedViewNumberOfHours As Integer
        Get
            Return _AdvancedViewNumberOfHours
        End Get
        Set(value As Integer)
            If Not _AdvancedViewNumberOfHours.Equals(value) Then
                _AdvancedViewNumberOfHours = value
                NotifyPropertyChanged("AdvancedViewNumberOfHours")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Preferences of the media library opened from this log.
    ''' </summary>
    Private _LibraryViewPreferences As MediaLibraryTilePreferences = New MediaLibraryTilePreferences
    Property LibraryViewPreferences As MediaLibraryTilePreferences
        Get
            Return _LibraryViewPreferences
        End Get
        Set(value As MediaLibraryTilePreferences)
            If _LibraryViewPreferences Is Nothing OrElse Not _LibraryViewPreferences.Equals(value) Then
                _LibraryViewPreferences = value
                NotifyPropertyChanged("LibraryViewPreferences")
            End If
        End Set
    End Property

    Public Overrides Sub GetPreferenceMetrics(props As Dictionary(Of String, String), metrics As Dictionary(Of String, Double))
        metrics.Add("openSegEditOnDoubleClick", CInt(OpenSegEditOnDoubleClick))
        metrics.Add("doubleHeight", CInt(DoubleHeight))
        metrics.Add("fillEntireItemWithColor", CInt(FillEntireItemWithColor))
        metrics.Add("advancedViewNumberOfHours", AdvancedViewNumberOfHours)
    End Sub
End Class
