' View models for a schedule-rules editor that show per-attribute settings in WPF.
' AttributeDetails wraps one station attribute, its rule set and a list of other attributes that
' may follow it. SetFromCriteria builds that list from a PerAttributeCriteria: an entry is ticked
' unless its attribute number is in PreventFollowBy. SetIntoCriteria does the reverse and writes
' the unticked entries back. Setters also raise notifications for the read-only flags that depend
' on them. VirtualCategoryViewModel and AttributeTypeViewModel pair an item type with an attribute
' type for display, and AttributeTypeViewModel holds the AttributeDetails list.
Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports System.Windows
Imports Newtonsoft.Json
Imports GaldeLio.MyriadDatabaseCore6.Schedule.Rules
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadCore6

Namespace Schedule.Rules

  Public Class AttributeDetails
    Implements INotifyPropertyChanged

    Public Sub New(attribute As StationAttribute)
      Me.Attribute = attribute
    End Sub

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
      RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Public Property Attribute As StationAttribute

    ''' <summary>
    ''' ItemCount and AverageLength are skipped by data-contract serialization.
    ''' </summary>
    <IgnoreDataMember>
    Public Property ItemCount As Integer

    <IgnoreDataMember>
    Public Property AverageLength As TimeSpan

    Public Class CanFollowClass
      Public Property Attribute As StationAttribute
      Public Property IsSelected As Boolean

      ''' <summary>
      ''' Json.NET skips this flag, so only Attribute and IsSelected are written out.
      ''' </summary>
      <JsonIgnore>
      Public Property IsNotSelectable As Boolean
    End Class

    Public Property Criteria As PerAttributeCriteria
    Private _RuleSet As RuleSet

    Public Property RuleSet As RuleSet
      Get
        Return _RuleSet
      End Get

      Set
        ' Assigning Nothing while the field is already Nothing still passes this test and raises
        ' the notifications. The dependent flags are notified too, because they read _RuleSet.
        If _RuleSet Is Nothing OrElse Not _RuleSet.Equals(Value) Then
          _RuleSet = Value
          NotifyPropertyChanged("RuleSet")
          NotifyPropertyChanged("HasRuleSet")
          NotifyPropertyChanged("NeedsRuleFollowSeparator")
          NotifyPropertyChanged("HasFollowRules")
        End If
      End Set
    End Property

    Public ReadOnly Property HasRuleSet As Boolean
      Get
        Return _RuleSet IsNot Nothing
      End Get
    End Property

    ''' <summary>
    ''' The follow list starts as an empty list rather than Nothing. So HasFollowRules is true even
    ''' with no entries, and this flag tracks only whether a rule set exists until the list is set
    ''' to Nothing.
    ''' </summary>
    Public ReadOnly Property NeedsRuleFollowSeparator As Boolean
      Get
        Return _RuleSet IsNot Nothing AndAlso _CanBeFollowedBy IsNot Nothing
      End Get
    End Property

    Public ReadOnly Property HasFollowRules As Boolean
      Get
        Return _CanBeFollowedBy IsNot Nothing
      End Get
    End Property

    Private _CanBeFollowedBy As New List(Of CanFollowClass)

    Public Property CanBeFollowedBy As List(Of CanFollowClass)
      Get
        Return _CanBeFollowedBy
      End Get

      Set
        If _CanBeFollowedBy Is Nothing OrElse Not _CanBeFollowedBy.Equals(Value) Then
          _CanBeFollowedBy = Value
          NotifyPropertyChanged("CanBeFollowedBy")
          NotifyPropertyChanged("NeedsRuleFollowSeparator")
          NotifyPropertyChanged("HasFollowRules")
        End If
      End Set
    End Property

    Public Sub SetFromCriteria(item As PerAttributeCriteria, relatedAttributes As List(Of StationAttribute))
      Criteria = item

      ' If either argument is Nothing, Criteria is still replaced but the follow list is left as
      ' it was. Otherwise the list is cleared and rebuilt, so repeated calls do not pile up
      ' entries.
      If item IsNot Nothing AndAlso relatedAttributes IsNot Nothing AndAlso _CanBeFollowedBy IsNot Nothing Then
        _CanBeFollowedBy.Clear()

        If relatedAttributes IsNot Nothing Then
          For Each ea In relatedAttributes
            ' The attribute is never offered as following itself, but when Attribute is Nothing
            ' every related attribute is added. Example: Attribute number 5, related 3, 5 and 7,
            ' PreventFollowBy {7} gives entry 3 ticked and entry 7 unticked.
            If Attribute Is Nothing OrElse ea.AttributeNumber <> Attribute.AttributeNumber Then
              _CanBeFollowedBy.Add(New CanFollowClass With {.Attribute = ea, .IsSelected = Not item.PreventFollowBy.Any(Function(p) p = ea.AttributeNumber)})
            End If
          Next
        End If
      End If
    End Sub

    Public Sub SetIntoCriteria(item As PerAttributeCriteria, relatedAttributes As List(Of StationAttribute))
      If _CanBeFollowedBy IsNot Nothing Then
        ' PreventFollowBy is rebuilt from scratch from the unticked entries, so the example above
        ' writes back {7}.
        item.PreventFollowBy.Clear()

        For Each ea In _CanBeFollowedBy
          If Not ea.IsSelected Then item.PreventFollowBy.Add(ea.Attribute.AttributeNumber)
        Next
      End If
    End Sub
  End Class

  Public Class VirtualCategoryViewModel
    Inherits FilterItemCaption

    Public Property ItemType As MediaItemTypes
    Public Property AttributeType As AttributeTypeInfo.AttributesTypeEnum = AttributeTypeInfo.AttributesTypeEnum.util
    Public ReadOnly Property ItemTypeAttributeTypeString As String
      Get
        ' Joins the two enum descriptions with one space.
        Return $"{EnumDescription(ItemType)} {EnumDescription(AttributeType)}"
      End Get
    End Property

    ''' <summary>
    ''' The caption starts as a localized resource string.
    ''' </summary>
    Public Overrides Property Caption As String = My.Resources.DatabaseResources.VirtualCategorySelectionCriteriaText

    Private _AttributeDetails As AttributeDetails
    Public Property AttributeDetails As AttributeDetails
      Get
        Return _AttributeDetails
      End Get

      Set
        If _AttributeDetails Is Nothing OrElse Not _AttributeDetails.Equals(Value) Then
          _AttributeDetails = Value
          NotifyPropertyChanged("AttributeDetails")
        End If
      End Set
    End Property
  End Class

  Public Class AttributeTypeViewModel
    Inherits FilterItemBase

    Public Sub New()
    End Sub

    Public Property ItemType As MediaItemTypes
    Public Property AttributeType As AttributeTypeInfo.AttributesTypeEnum

    Public ReadOnly Property ItemTypeAttributeTypeString As String
      Get
        Return $"{EnumDescription(ItemType)} {EnumDescription(AttributeType)}"
      End Get
    End Property

    Private _AllAttributes As New List(Of AttributeDetails)

    Public Property AllAttributes As List(Of AttributeDetails)
      Get
        Return _AllAttributes
      End Get

      Set(value As List(Of AttributeDetails))
        If _AllAttributes Is Nothing OrElse Not _AllAttributes.Equals(value) Then
          _AllAttributes = value
          NotifyPropertyChanged("AllAttributes")
        End If
      End Set
    End Property

    ''' <summary>
    ''' Builds a template in code holding one centred CheckBox. Its IsChecked is bound to
    ''' bindingPath on each row's data context, so the caller chooses which Boolean property the
    ''' column edits.
    ''' </summary>
    Private Shared Function GetDataTemplate(bindingPath As String) As DataTemplate
      Dim dt As New DataTemplate
      Dim stackPanelFactory As New FrameworkElementFactory(GetType(System.Windows.Controls.CheckBox))

      stackPanelFactory.SetValue(System.Windows.FrameworkElement.HorizontalAlignmentProperty, HorizontalAlignment.Center)
      stackPanelFactory.SetValue(System.Windows.FrameworkElement.VerticalAlignmentProperty, VerticalAlignment.Center)
      stackPanelFactory.SetBinding(System.Windows.Controls.Primitives.ToggleButton.IsCheckedProperty, New System.Windows.Data.Binding(bindingPath))

      dt.VisualTree = stackPanelFactory
      Return dt
    End Function
  End Class

End Namespace
