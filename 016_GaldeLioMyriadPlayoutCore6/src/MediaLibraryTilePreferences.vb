' Holds the media library tile's display and search preferences, each backed by a private field.
' Setters raise a change notification through the inherited NotifyPropertyChanged only when the
' value actually changes. GetPreferenceMetrics exports five of the boolean flags as numbers. The
' filters column width is stored once as a GridLength and exposed both as that GridLength and as a
' plain Double for serialization.
Imports System.Runtime.Serialization

Public Class MediaLibraryTilePreferences
    Inherits TilePreferencesBase

    ''' <summary>
    ''' Booleans pass through CInt, so True is recorded as -1 and False as 0. Dictionary.Add throws
    ''' if a key is already present, so each call needs a metrics dictionary without these keys.
    ''' Consumers match the key spellings exactly, mixed casing included.
    ''' </summary>
    Public Overrides Sub GetPreferenceMetrics(props As Dictionary(Of String, String), metrics As Dictionary(Of String, Double))
        metrics.Add("AdvancedMode", CInt(AdvancedMode))
        metrics.Add("BypassDateHourRestrictions", CInt(BypassDateHourRestrictions))
        metrics.Add("autoShowSmartInfo", CInt(AutoShowSmartInfo))
        metrics.Add("searchResultsShowGroupBy", CInt(SearchResultsShowGroupBy))
        metrics.Add("SearchResultsShowMostRecentPlay", CInt(SearchResultsShowMostRecentPlay))
    End Sub

    ''' <summary>
    ''' This is the only flag here that defaults to True; the other booleans start False.
    ''' </summary>
    Private _AutoShowSmartInfo As Boolean = True
    Property AutoShowSmartInfo As Boolean
        Get
            Return _AutoShowSmartInfo
        End Get
        Set(value As Boolean)
            ' The equality check suppresses redundant notifications, so bound views refresh only
            ' on real changes.
            If Not _AutoShowSmartInfo.Equals(value) Then
                _AutoShowSmartInfo = value
                NotifyPropertyChanged("AutoShowSmartInfo")
            End If
        End Set
    End Property

    Private _SearchResultsLayout As String
    ''' <summary>
    ''' Setting this does not update SearchResultsColumnLayout; the two strings are stored
    ''' independently.
    ''' </summary>
    <Obsolete("Use SearchResultsColumnLayout instead")>
    Property SearchResultsLayout As String
        Get
            Return _SearchResultsLayout
        End Get
        Set(value As String)
            ' The Nothing test runs first because Equals cannot be called on a null field. As a
            ' result, assigning Nothing while the field is already Nothing still raises a
            ' notification.
            If _SearchResultsLayout Is Nothing OrElse Not _SearchResultsLayout.Equals(value) Then
                _SearchResultsLayout = value
                NotifyPropertyChanged("SearchResultsLayout")
            End If
        End Set
    End Property

    Private _SearchResultsColumnLayout As String
    Property SearchResultsColumnLayout As String
        Get
            Return _SearchResultsColumnLayout
        End Get
        Set(value As String)
            If _SearchResultsColumnLayout Is Nothing OrElse Not _SearchResultsColumnLayout.Equals(value) Then
                _SearchResultsColumnLayout = value
                NotifyPropertyChanged("SearchResultsColumnLayout")
            End If
        End Set
    End Property

    Private _SearchResultsShowGroupBy As Boolean
    Property SearchResultsShowGroupBy As Boolean
        Get
            Return _SearchResultsShowGroupBy
        End Get
        Set(value As Boolean)
            If Not _SearchResultsShowGroupBy.Equals(value) Then
                _SearchResultsShowGroupBy = value
                NotifyPropertyChanged("SearchResultsShowGroupBy")
            End If
        End Set
    End Property

    Private _SearchResultsShowMostRecentPlay As Boolean
    Property SearchResultsShowMostRecentPlay As Boolean
        Get
            Return _SearchResultsShowMostRecentPlay
        End Get
        Set(value As Boolean)
            If Not _SearchResultsShowMostRecentPlay.Equals(value) Then
                _SearchResultsShowMostRecentPlay = value
                NotifyPropertyChanged("SearchResultsShowMostRecentPlay")
            End If
        End Set
    End Property

    Private _SearchResultsShowCopyright As Boolean
    Property SearchResultsShowCopyright As Boolean
        Get
            Return _SearchResultsShowCopyright
        End Get
        Set(value As Boolean)
            If Not _SearchResultsShowCopyright.Equals(value) Then
                _SearchResultsShowCopyright = value
                NotifyPropertyChanged("SearchResultsShowCopyright")
            End If
        End Set
    End Property

    Private _AdvancedMode As Boolean
    Property AdvancedMode As Boolean
        Get
            Return _AdvancedMode
        End Get
        Set(value As Boolean)
            If Not _AdvancedMode.Equals(value) Then
                _AdvancedMode = value
                NotifyPropertyChanged("AdvancedMode")
            End If
        End Set
    End Property

    Private _BypassDateHourRestrictions As Boolean
    Property BypassDateHourRestrictions As Boolean
        Get
            Return _BypassDateHourRestrictions
        End Get
        Set(value As Boolean)
            If Not _BypassDateHourRestrictions.Equals(value) Then
                _BypassDateHourRestrictions = value
                NotifyPropertyChanged("BypassDateHourRestrictions")
            End If
        End Set
    End Property

    ''' <summary>
    ''' GridLength(Double) creates a pixel-unit length, so the default is 180 pixels.
    ''' </summary>
    Private _FiltersColumnGridWidth As System.Windows.GridLength = New System.Windows.GridLength(180)
    <DataMember>
    Property FiltersWidth As Double
        Get
            ' Value returns only the number and ignores the unit, so a star length of 2 reads back
            ' as 2.
            Return _FiltersColumnGridWidth.Value
        End Get
        Set(value As Double)
            ' Routing through FiltersColumnGridWidth reuses its change check and both
            ' notifications. Any width set this way becomes a pixel length.
            FiltersColumnGridWidth = New System.Windows.GridLength(value)
        End Set
    End Property

    <IgnoreDataMember()>
    Property FiltersColumnGridWidth As System.Windows.GridLength
        Get
            Return _FiltersColumnGridWidth
        End Get
        Set(value As System.Windows.GridLength)
            If Not _FiltersColumnGridWidth.Equals(value) Then
                _FiltersColumnGridWidth = value
                ' Both names are raised because both properties read the same field, so listeners
                ' bound to either one see the change.
                NotifyPropertyChanged("FiltersColumnGridWidth")
                NotifyPropertyChanged("FiltersWidth")
            End If
        End Set
    End Property
End Class
