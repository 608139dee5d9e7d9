' Stores per-user layout and view state for the schedule and playout editors. This covers window
' rectangles, deck view settings, expander and pane flags for navigation, log analysis and
' research panels, and the research pane width. Most properties follow one pattern: a private
' field with a default, and a setter that writes and calls NotifyPropertyChanged only when the new
' value differs. The exceptions are the obsolete deck column widths, which store without
' notifying, and the rules editor auto-properties, which never notify. GetPreferenceMetrics
' reports four of the Boolean settings as strings.
Imports GaldeLio.Common6
Imports System.ComponentModel
Imports System.Collections.Generic
Imports System.Windows

Public Class ScheduleEditPreferences
    Inherits PreferencesBase

    ''' <summary>
    ''' Rect is a structure, so until assigned this holds a zero-size rectangle at the origin. That
    ''' is not Rect.Empty, whose width and height are negative infinity.
    ''' </summary>
    Private _ClockEditorWindowLastPosition As Rect
    ''' <summary>
    ''' The last position and size of the clock editor window (Myriad Schedule). 
    ''' </summary>
    ''' <value>Rect value</value>
    ''' <returns>Rect value</returns>
    ''' <remarks></remarks>
    Public Property ClockEditorWindowLastPosition() As Rect
        Get
            Return _ClockEditorWindowLastPosition
        End Get
        Set(ByVal Value As Rect)
            ' Rect.Equals compares X, Y, Width and Height exactly, so a move of a fraction of a
            ' pixel still counts as a change and notifies.
            If Not _ClockEditorWindowLastPosition.Equals(Value) Then
                _ClockEditorWindowLastPosition = Value
                ' The literal name is the only link from this change to the property, so it must
                ' be kept in step if the property is renamed.
                NotifyPropertyChanged("ClockEditorWindowLastPosition")
            End If
        End Set
    End Property

    Private _FillEntireClockItemWithColor As Boolean
    ''' <summary>
    ''' Use color fill behind the entire clock items background.
    ''' </summary>
    ''' <value>boolean</value>
    ''' <returns>boolean</returns>
    ''' <remarks></remarks>
    Public Property FillEntireClockItemWithColor() As Boolean
        Get
            Return _FillEntireClockItemWithColor
        End Get
        Set(ByVal Value As Boolean)

            ' Defaults to False, so clock items are not fully filled until the user enables it.
            If Not _FillEntireClockItemWithColor.Equals(Value) Then
                _FillEntireClockItemWithColor = Value
                NotifyPropertyChanged("FillEntireClockItemWithColor")
            End If

        End Set
    End Property

    ''' <summary>
    ''' Starts as an empty string rather than Nothing, so the setter's Equals call has an instance
    ''' to run on until Nothing is assigned.
    ''' </summary>
    Private _LastClockFilePath As String = ""

    Public Property LastClockFilePath() As String
        Get
            Return _LastClockFilePath
        End Get
        Set(ByVal Value As String)
            ' The Is Nothing test comes first because calling Equals on a Nothing field would
            ' throw. Once the field is Nothing, every assignment, even Nothing again, notifies.
            ' String.Equals is ordinal and case-sensitive, so "C:\Clocks" and "c:\clocks" count as
            ' different paths.
            If _LastClockFilePath Is Nothing OrElse Not _LastClockFilePath.Equals(Value) Then
                _LastClockFilePath = Value
                NotifyPropertyChanged("LastClockFilePath")
            End If
        End Set
    End Property

    Private _ShowDeckPositions As Boolean
    ''' <summary>
    ''' Display the deck positions for the items on the deck
    ''' </summary>
    ''' <value></value>
    ''' <returns>boolean</returns>
    ''' <remarks></remarks>
    Public Property ShowDeckPositions() As Boolean
        Get
            Return _ShowDeckPositions
        End Get
        Set(ByVal Value As Boolean)
            ' Defaults to False, so deck positions stay hidden until turned on.
            If Not _ShowDeckPositions.Equals(Value) Then
                _ShowDeckPositions = Value
                NotifyPropertyChanged("ShowDeckPositions")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The four obsolete widths keep numeric defaults (80, 250, 200, 80) but cannot be read or
    ''' written by compiled code.
    ''' </summary>
    Private _DeckViewMediaIdColumnWidth As Double = 80
    ''' <summary>
    ''' Passing True makes any compiled reference to this property an error rather than a warning.
    ''' The member still exists on the type, so reflection can still reach it.
    ''' </summary>
    <Obsolete("Replaced by DeckViewColumnLayout", True)>
    Public Property DeckViewMediaIdColumnWidth() As Double
        Get
            Return _DeckViewMediaIdColumnWidth
        End Get
        Set(ByVal Value As Double)
            ' Unlike the active settings, these obsolete setters store the value without calling
            ' NotifyPropertyChanged.
            If Not _DeckViewMediaIdColumnWidth.Equals(Value) Then
                _DeckViewMediaIdColumnWidth = Value
            End If
        End Set
    End Property

    Private _DeckViewItemTitleColumnWidth As Double = 250
    <Obsolete("Replaced by DeckViewColumnLayout", True)>
    Public Property DeckViewItemTitleColumnWidth() As Double
        Get
            Return _DeckViewItemTitleColumnWidth
        End Get
        Set(ByVal Value As Double)
            If Not _DeckViewItemTitleColumnWidth.Equals(Value) Then
                _DeckViewItemTitleColumnWidth = Value
            End If
        End Set
    End Property

    Private _DeckViewItemSubTitleColumnWidth As Double = 200
    <Obsolete("Replaced by DeckViewColumnLayout", True)>
    Public Property DeckViewItemSubTitleColumnWidth() As Double
        Get
            Return _DeckViewItemSubTitleColumnWidth
        End Get
        Set(ByVal Value As Double)
            If Not _DeckViewItemSubTitleColumnWidth.Equals(Value) Then
                _DeckViewItemSubTitleColumnWidth = Value
            End If
        End Set
    End Property

    Private _DeckViewExtroColumnWidth As Double = 80
    ''' <summary>
    ''' How wide is the extro duration column
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Obsolete("Replaced by DeckViewColumnLayout", True)>
    Public Property DeckViewExtroColumnWidth() As Double
        Get
            Return _DeckViewExtroColumnWidth
        End Get
        Set(ByVal Value As Double)
            If Not _DeckViewExtroColumnWidth.Equals(Value) Then
                _DeckViewExtroColumnWidth = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' No initializer, so this starts as Nothing and the first assignment always notifies, even one
    ''' of Nothing.
    ''' </summary>
    Private _DeckViewColumnLayout As String
    ''' <summary>
    ''' The last column layout for deckview in playout
    ''' </summary>
    ''' <value></value>
    ''' <returns>string - use ToArray to convert back to the first level,second level arrays</returns>
    ''' <remarks></remarks>
    Public Property DeckViewColumnLayout() As String
        Get
            Return _DeckViewColumnLayout
        End Get
        Set(ByVal Value As String)
            ' Uses the same null-first ordering as LastClockFilePath. The layout is kept as an
            ' opaque string and is not parsed or validated here.
            If _DeckViewColumnLayout Is Nothing OrElse Not _DeckViewColumnLayout.Equals(Value) Then
                _DeckViewColumnLayout = Value
                NotifyPropertyChanged("DeckViewColumnLayout")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Like the clock editor rectangle, this is a zero-size Rect at the origin until first
    ''' assigned.
    ''' </summary>
    Private _LastMediaDeckWindowPosition As Rect
    ''' <summary>
    ''' The last location and size of the media deck editor.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property LastMediaDeckWindowPosition() As Rect
        Get
            Return _LastMediaDeckWindowPosition
        End Get
        Set(ByVal Value As Rect)
            If Not _LastMediaDeckWindowPosition.Equals(Value) Then
                _LastMediaDeckWindowPosition = Value
                NotifyPropertyChanged("LastMediaDeckWindowPosition")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Defaults to True, so the hint shows until the user turns it off.
    ''' </summary>
    Private _ShowSeeAllItemsHint As Boolean = True

    ''' <summary>
    ''' Show the "There is an item for every day of the year" Hint in Playout Canvas
    ''' </summary>
    ''' <value>boolean - default is true</value>
    ''' <returns>boolean</returns>
    ''' <remarks></remarks>
    Public Property ShowSeeAllItemsHint() As Boolean
        Get
            Return _ShowSeeAllItemsHint
        End Get
        Set(ByVal Value As Boolean)
            If Not _ShowSeeAllItemsHint.Equals(Value) Then
                _ShowSeeAllItemsHint = Value
                NotifyPropertyChanged("ShowSeeAllItemsHint")
            End If
        End Set
    End Property

#Region "media view criteria rules editor properties"

    'The following properties are not currently used but are kept here to store preferences.

    Public Property RulesEditorSongCategoriesExpanded As Boolean = True

    ''' <summary>
    ''' This and the following rules editor flags are auto-properties, so assigning them never calls
    ''' NotifyPropertyChanged. Only the song categories, virtual song category and link categories
    ''' start expanded; the rest start collapsed.
    ''' </summary>
    Public Property RulesEditorVirtualSongCategoryExpanded As Boolean = True

    Public Property RulesEditorSongTypesExpanded As Boolean = False

    Public Property RulesEditorSongGendersExpanded As Boolean = False

    Public Property RulesEditorSongErasExpanded As Boolean = False

    Public Property RulesEditorSongCharacteristicsExpanded As Boolean = False

    Public Property RulesEditorSongTagsExpanded As Boolean = False

    Public Property RulesEditorLinkCategoriesExpanded As Boolean = True

    Public Property RulesEditorLinkTypesExpanded As Boolean = False

    Public Property RulesEditorLinkGendersExpanded As Boolean = False

    Public Property RulesEditorLinkErasExpanded As Boolean = False

    Public Property RulesEditorLinkCharacteristicsExpanded As Boolean = False

    Public Property RulesEditorLinkTagsExpanded As Boolean = False

#End Region


    ''' <summary>
    ''' The three log analysis expanders all default to True, so each section starts open.
    ''' </summary>
    Private _IsLogAnalysisSummaryExpanded As Boolean = True
    Public Property IsLogAnalysisSummaryExpanded() As Boolean
        Get
            Return _IsLogAnalysisSummaryExpanded
        End Get
        Set(ByVal Value As Boolean)
            If Not _IsLogAnalysisSummaryExpanded.Equals(Value) Then
                _IsLogAnalysisSummaryExpanded = Value
                NotifyPropertyChanged("IsLogAnalysisSummaryExpanded")
            End If
        End Set
    End Property

    Private _IsLogAnalysisSongAttributesExpanded As Boolean = True
    Public Property IsLogAnalysisSongAttributesExpanded() As Boolean
        Get
            Return _IsLogAnalysisSongAttributesExpanded
        End Get
        Set(ByVal Value As Boolean)
            If Not _IsLogAnalysisSongAttributesExpanded.Equals(Value) Then
                _IsLogAnalysisSongAttributesExpanded = Value
                NotifyPropertyChanged("IsLogAnalysisSongAttributesExpanded")
            End If
        End Set
    End Property

    Private _IsLogAnalysisSongCharacteristicTimeLineExpanded As Boolean = True
    Public Property IsLogAnalysisSongCharacteristicTimeLineExpanded() As Boolean
        Get
            Return _IsLogAnalysisSongCharacteristicTimeLineExpanded
        End Get
        Set(ByVal Value As Boolean)
            If Not _IsLogAnalysisSongCharacteristicTimeLineExpanded.Equals(Value) Then
                _IsLogAnalysisSongCharacteristicTimeLineExpanded = Value
                NotifyPropertyChanged("IsLogAnalysisSongCharacteristicTimeLineExpanded")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Defaults to True, and it is one of the four values reported by GetPreferenceMetrics.
    ''' </summary>
    Private _IsFastStationSwitcherVisible As Boolean = True
    Public Property IsFastStationSwitcherVisible() As Boolean
        Get
            Return _IsFastStationSwitcherVisible
        End Get
        Set(ByVal Value As Boolean)
            If Not _IsFastStationSwitcherVisible.Equals(Value) Then
                _IsFastStationSwitcherVisible = Value
                NotifyPropertyChanged("IsFastStationSwitcherVisible")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The media, clocks, schedule and reports navigation groups each keep an independent flag, and
    ''' all start expanded.
    ''' </summary>
    Private _IsAppNavigationMediaExpanded As Boolean = True
    Public Property IsAppNavigationMediaExpanded() As Boolean
        Get
            Return _IsAppNavigationMediaExpanded
        End Get
        Set(ByVal Value As Boolean)
            If Not _IsAppNavigationMediaExpanded.Equals(Value) Then
                _IsAppNavigationMediaExpanded = Value
                NotifyPropertyChanged("IsAppNavigationMediaExpanded")
            End If
        End Set
    End Property

    Private _IsAppNavigationClocksExpanded As Boolean = True
    Public Property IsAppNavigationClocksExpanded() As Boolean
        Get
            Return _IsAppNavigationClocksExpanded
        End Get
        Set(ByVal Value As Boolean)
            If Not _IsAppNavigationClocksExpanded.Equals(Value) Then
                _IsAppNavigationClocksExpanded = Value
                NotifyPropertyChanged("IsAppNavigationClocksExpanded")
            End If
        End Set
    End Property

    Private _IsAppNavigationScheduleExpanded As Boolean = True
    Public Property IsAppNavigationScheduleExpanded() As Boolean
        Get
            Return _IsAppNavigationScheduleExpanded
        End Get
        Set(ByVal Value As Boolean)
            If Not _IsAppNavigationScheduleExpanded.Equals(Value) Then
                _IsAppNavigationScheduleExpanded = Value
                NotifyPropertyChanged("IsAppNavigationScheduleExpanded")
            End If
        End Set
    End Property

    Private _IsAppNavigationReportsExpanded As Boolean = True
    Public Property IsAppNavigationReportsExpanded() As Boolean
        Get
            Return _IsAppNavigationReportsExpanded
        End Get
        Set(ByVal Value As Boolean)
            If Not _IsAppNavigationReportsExpanded.Equals(Value) Then
                _IsAppNavigationReportsExpanded = Value
                NotifyPropertyChanged("IsAppNavigationReportsExpanded")
            End If
        End Set
    End Property
    Private _IsResearchPaneExpanded As Boolean = True
    Public Property IsResearchPaneExpanded() As Boolean
        Get
            Return _IsResearchPaneExpanded
        End Get
        Set(ByVal Value As Boolean)
            If Not _IsResearchPaneExpanded.Equals(Value) Then
                _IsResearchPaneExpanded = Value
                NotifyPropertyChanged("IsResearchPaneExpanded")
            End If
        End Set
    End Property


    ''' <summary>
    ''' Visibility and expansion are separate flags, so hiding the pane leaves
    ''' IsResearchPaneExpanded at whatever it was.
    ''' </summary>
    Private _IsResearchPaneVisible As Boolean = True
    Public Property IsResearchPaneVisible() As Boolean
        Get
            Return _IsResearchPaneVisible
        End Get
        Set(ByVal Value As Boolean)
            If Not _IsResearchPaneVisible.Equals(Value) Then
                _IsResearchPaneVisible = Value
                NotifyPropertyChanged("IsResearchPaneVisible")
            End If
        End Set
    End Property

    ''' <summary>
    ''' No range check is applied, so zero or negative widths are stored as given. Double.Equals
    ''' treats NaN as equal to NaN, unlike the = operator, so assigning NaN twice notifies only
    ''' once.
    ''' </summary>
    Private _ResearchPaneWidth As Double = 350
    Public Property ResearchPaneWidth() As Double
        Get
            Return _ResearchPaneWidth
        End Get
        Set(ByVal Value As Double)
            If Not _ResearchPaneWidth.Equals(Value) Then
                _ResearchPaneWidth = Value
                NotifyPropertyChanged("ResearchPaneWidth")
            End If
        End Set
    End Property

    Private _IsResearchSummaryExpanded As Boolean = True
    Public Property IsResearchSummaryExpanded() As Boolean
        Get
            Return _IsResearchSummaryExpanded
        End Get
        Set(ByVal Value As Boolean)
            If Not _IsResearchSummaryExpanded.Equals(Value) Then
                _IsResearchSummaryExpanded = Value
                NotifyPropertyChanged("IsResearchSummaryExpanded")
            End If
        End Set
    End Property
    ''' <summary>
    ''' The votes, number of plays and smart info research sections each have a Visible and an
    ''' Expanded flag, all defaulting to True.
    ''' </summary>
    Private _IsResearchVotesVisible As Boolean = True
    Public Property IsResearchVotesVisible() As Boolean
        Get
            Return _IsResearchVotesVisible
        End Get
        Set(ByVal Value As Boolean)
            If Not _IsResearchVotesVisible.Equals(Value) Then
                _IsResearchVotesVisible = Value
                NotifyPropertyChanged("IsResearchVotesVisible")
            End If
        End Set
    End Property
    Private _IsResearchVotesExpanded As Boolean = True
    Public Property IsResearchVotesExpanded() As Boolean
        Get
            Return _IsResearchVotesExpanded
        End Get
        Set(ByVal Value As Boolean)
            If Not _IsResearchVotesExpanded.Equals(Value) Then
                _IsResearchVotesExpanded = Value
                NotifyPropertyChanged("IsResearchVotesExpanded")
            End If
        End Set
    End Property

    Private _IsResearchNumberPlaysVisible As Boolean = True
    Public Property IsResearchNumberPlaysVisible() As Boolean
        Get
            Return _IsResearchNumberPlaysVisible
        End Get
        Set(ByVal Value As Boolean)
            If Not _IsResearchNumberPlaysVisible.Equals(Value) Then
                _IsResearchNumberPlaysVisible = Value
                NotifyPropertyChanged("IsResearchNumberPlaysVisible")
            End If
        End Set
    End Property

    Private _IsResearchNumberPlaysExpanded As Boolean = True
    Public Property IsResearchNumberPlaysExpanded() As Boolean
        Get
            Return _IsResearchNumberPlaysExpanded
        End Get
        Set(ByVal Value As Boolean)
            If Not _IsResearchNumberPlaysExpanded.Equals(Value) Then
                _IsResearchNumberPlaysExpanded = Value
                NotifyPropertyChanged("IsResearchNumberPlaysExpanded")
            End If
        End Set
    End Property

    Private _IsResearchSmartInfoVisible As Boolean = True
    Public Property IsResearchSmartInfoVisible() As Boolean
        Get
            Return _IsResearchSmartInfoVisible
        End Get
        Set(ByVal Value As Boolean)
            If Not _IsResearchSmartInfoVisible.Equals(Value) Then
                _IsResearchSmartInfoVisible = Value
                NotifyPropertyChanged("IsResearchSmartInfoVisible")
            End If
        End Set
    End Property

    Private _IsResearchSmartInfoExpanded As Boolean = True
    Public Property IsResearchSmartInfoExpanded() As Boolean
        Get
            Return _IsResearchSmartInfoExpanded
        End Get
        Set(ByVal Value As Boolean)
            If Not _IsResearchSmartInfoExpanded.Equals(Value) Then
                _IsResearchSmartInfoExpanded = Value
                NotifyPropertyChanged("IsResearchSmartInfoExpanded")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Adds four entries to props and leaves metrics untouched. Each Boolean is implicitly
    ''' converted to "True" or "False" to fit the String values, which compiles only because Option
    ''' Strict is off here. Dictionary.Add throws ArgumentException on an existing key, so the same
    ''' props instance cannot be filled twice.
    ''' </summary>
    Public Overrides Sub GetPreferenceMetrics(props As System.Collections.Generic.Dictionary(Of System.String, System.String), metrics As System.Collections.Generic.Dictionary(Of System.String, System.Double))
        props.Add("ShowDeckPositions", ShowDeckPositions)
        props.Add("FillEntireClockItemWithColor", FillEntireClockItemWithColor)
        props.Add("IsFastStationSwitcherVisible", IsFastStationSwitcherVisible)
        ' Only these four settings are reported; rectangles, paths, the column layout and the pane
        ' width are not.
        props.Add("IsResearchPaneVisible", IsResearchPaneVisible)
    End Sub
End Class
