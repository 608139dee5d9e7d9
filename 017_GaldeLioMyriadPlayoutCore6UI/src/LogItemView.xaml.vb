' A WPF user control that displays one log item, exposing its layout and display options as
' dependency properties for its XAML to bind to. Clicks on its three inner buttons are re-raised
' as the control's own events, with the control as sender. The four color-mode properties share
' one change callback that copies each new value into the current ViewModel, cast to
' LogItemViewModel. That callback does nothing while ViewModel is Nothing, and setting ViewModel
' does not replay the color settings, so the view model has to be set before those options are
' changed if it is to receive them.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
''' <summary>
''' Interaction logic for LogItemView.xaml
''' </summary>
Partial Public Class LogItemView
   Inherits UserControl
   Implements INotifyPropertyChanged

   ''' <summary>
   ''' Backing store for ViewModel. It has no change callback, so assigning a new view model does
   ''' not copy the current UseItemTypeColors, UseCustomColors, UseCategoryColors or
   ''' FillEntireItemWithColor values into it. UseColorsPropertyChanged casts whatever is stored
   ''' here to LogItemViewModel, so a value of another type makes that cast throw.
   ''' </summary>
   Public Shared ReadOnly ViewModelProperty As DependencyProperty = DependencyProperty.Register("ViewModel", GetType(QaeLogItemViewModel), GetType(LogItemView), New PropertyMetadata(Nothing))

   Sub New()

      ' This call is required by the designer.
      InitializeComponent()

   End Sub

#Region "INotifyPropertyChanged"

   Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

   ''' <summary>
   ''' Raising the event with no subscribers does nothing. The dependency properties below report
   ''' their changes through WPF's own property system, not through this event.
   ''' </summary>
   Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
      RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
   End Sub

#End Region '  INotifyPropertyChanged

   Property ViewModel As QaeLogItemViewModel
      Get
         ' GetValue returns Object, and the result is converted to QaeLogItemViewModel implicitly
         ' on return.
         Return GetValue(ViewModelProperty)
      End Get
      Set
         SetValue(ViewModelProperty, Value)
      End Set
   End Property

   Public Event ChainTypeClickEvent(ByVal sender As Object, ByVal e As RoutedEventArgs)

   ''' <summary>
   ''' Re-raises with Me as sender, so listeners receive this LogItemView rather than the inner
   ''' button. The RoutedEventArgs are passed on unchanged, so e.Source and e.OriginalSource still
   ''' refer to the button.
   ''' </summary>
   Private Sub ChainType_Click(sender As Object, e As RoutedEventArgs) Handles ChainTypeButton.Click
      RaiseEvent ChainTypeClickEvent(Me, e)
   End Sub

   Public Event ItemTypeClick(ByVal sender As Object, ByVal e As RoutedEventArgs)

   ''' <summary>
   ''' Same pattern as ChainType_Click: the sender is replaced by this control and the event args
   ''' are forwarded as they are.
   ''' </summary>
   Private Sub ItemTypeButton_Click(sender As Object, e As RoutedEventArgs) Handles ItemTypeButton.Click
      RaiseEvent ItemTypeClick(Me, e)
   End Sub

   Public Event FillThisHourClicked(ByVal sender As Object, ByVal e As RoutedEventArgs)

   ''' <summary>
   ''' Wired to the FillThisHourLink element despite the handler's name. As with the other buttons,
   ''' the sender is replaced by Me.
   ''' </summary>
   Private Sub FillThisHourButton_Click(sender As Object, e As RoutedEventArgs) Handles FillThisHourLink.Click
      RaiseEvent FillThisHourClicked(Me, e)
   End Sub

   Public Property ShowFillThisHour() As Boolean
      Get
         Return GetValue(ShowFillThisHourProperty)
      End Get
      Set
         SetValue(ShowFillThisHourProperty, Value)
      End Set
   End Property
   Public Shared ReadOnly ShowFillThisHourProperty As DependencyProperty = DependencyProperty.Register("ShowFillThisHour", GetType(Boolean), GetType(LogItemView), New PropertyMetadata(Nothing))

   Public ReadOnly Property TouchEnabled As Boolean
      Get
         ' Evaluated on every read, and true whenever at least one tablet or touch device is
         ' registered. It is a plain property that raises no change notification, so a binding
         ' keeps the value it first read even if devices are added or removed later.
         Return Tablet.TabletDevices.Count > 0
      End Get
   End Property

   Public Property DoubleHeight() As Boolean
      Get
         Return GetValue(DoubleHeightProperty)
      End Get
      Set
         SetValue(DoubleHeightProperty, Value)
      End Set
   End Property
   Public Shared ReadOnly DoubleHeightProperty As DependencyProperty = _
   DependencyProperty.Register("DoubleHeight", GetType(Boolean), GetType(LogItemView), New PropertyMetadata(False))

   Public Property SplitLogMode() As Boolean
      Get
         Return GetValue(SplitLogModeProperty)
      End Get
      Set
         SetValue(SplitLogModeProperty, Value)
      End Set
   End Property
   Public Shared ReadOnly SplitLogModeProperty As DependencyProperty = _
   DependencyProperty.Register("SplitLogMode", GetType(Boolean), GetType(LogItemView), New PropertyMetadata(False))

   Public Property ShowLargeFonts() As Boolean
      Get
         Return GetValue(ShowLargeFontsProperty)
      End Get
      Set
         SetValue(ShowLargeFontsProperty, Value)
      End Set
   End Property
   Public Shared ReadOnly ShowLargeFontsProperty As DependencyProperty = _
   DependencyProperty.Register("ShowLargeFonts", GetType(Boolean), GetType(LogItemView), New PropertyMetadata(False))

   Public Property SingleRowCol1Contents() As LogItemViewCellContentsEnum
      Get
         Return GetValue(SingleRowCol1ContentsProperty)
      End Get
      Set
         SetValue(SingleRowCol1ContentsProperty, Value)
      End Set
   End Property
   ''' <summary>
   ''' The layout cells below all take LogItemViewCellContentsEnum values. The defaults are StartId
   ''' then Description for the single-row cells, and StartId, Unknown, Description and Length for
   ''' the two-row grid, read row by row.
   ''' </summary>
   Public Shared ReadOnly SingleRowCol1ContentsProperty As DependencyProperty = _
   DependencyProperty.Register("SingleRowCol1Contents", GetType(LogItemViewCellContentsEnum), GetType(LogItemView), New PropertyMetadata(LogItemViewCellContentsEnum.StartId))

   Public Property SingleRowCol2Contents() As LogItemViewCellContentsEnum
      Get
         Return GetValue(SingleRowCol2ContentsProperty)
      End Get
      Set
         SetValue(SingleRowCol2ContentsProperty, Value)
      End Set
   End Property
   Public Shared ReadOnly SingleRowCol2ContentsProperty As DependencyProperty = _
   DependencyProperty.Register("SingleRowCol2Contents", GetType(LogItemViewCellContentsEnum), GetType(LogItemView), New PropertyMetadata(LogItemViewCellContentsEnum.Description))

   Public Property Row1Col1Contents() As LogItemViewCellContentsEnum
      Get
         Return GetValue(Row1Col1ContentsProperty)
      End Get
      Set
         SetValue(Row1Col1ContentsProperty, Value)
      End Set
   End Property
   Public Shared ReadOnly Row1Col1ContentsProperty As DependencyProperty = _
   DependencyProperty.Register("Row1Col1Contents", GetType(LogItemViewCellContentsEnum), GetType(LogItemView), New PropertyMetadata(LogItemViewCellContentsEnum.StartId))

   Public Property Row1Col2Contents() As LogItemViewCellContentsEnum
      Get
         Return GetValue(Row1Col2ContentsProperty)
      End Get
      Set
         SetValue(Row1Col2ContentsProperty, Value)
      End Set
   End Property
   Public Shared ReadOnly Row1Col2ContentsProperty As DependencyProperty = _
   DependencyProperty.Register("Row1Col2Contents", GetType(LogItemViewCellContentsEnum), GetType(LogItemView), New PropertyMetadata(LogItemViewCellContentsEnum.Unknown))

   Public Property Row2Col1Contents() As LogItemViewCellContentsEnum
      Get
         Return GetValue(Row2Col1ContentsProperty)
      End Get
      Set
         SetValue(Row2Col1ContentsProperty, Value)
      End Set
   End Property
   Public Shared ReadOnly Row2Col1ContentsProperty As DependencyProperty = _
   DependencyProperty.Register("Row2Col1Contents", GetType(LogItemViewCellContentsEnum), GetType(LogItemView), New PropertyMetadata(LogItemViewCellContentsEnum.Description))

   Public Property Row2Col2Contents() As LogItemViewCellContentsEnum
      Get
         Return GetValue(Row2Col2ContentsProperty)
      End Get
      Set
         SetValue(Row2Col2ContentsProperty, Value)
      End Set
   End Property
   Public Shared ReadOnly Row2Col2ContentsProperty As DependencyProperty = _
   DependencyProperty.Register("Row2Col2Contents", GetType(LogItemViewCellContentsEnum), GetType(LogItemView), New PropertyMetadata(LogItemViewCellContentsEnum.Length))

   Public ReadOnly Property IsDarkTheme As Boolean
      Get
         ' Read from the shared TelerikMethods.Current on each access, with no notification when
         ' the theme changes.
         Return TelerikMethods.Current.IsDarkTheme
      End Get
   End Property

   Public Property UseItemTypeColors As Boolean
      Get
         Return GetValue(UseItemTypeColorsProperty)
      End Get
      Set(value As Boolean)
         SetValue(UseItemTypeColorsProperty, value)
      End Set
   End Property
   ''' <summary>
   ''' This is the only color option that defaults to True. WPF invokes the callback only when the
   ''' effective value changes. For example, setting UseItemTypeColors to False on a new control
   ''' fires it (True to False) and copies False into the view model, while setting UseCustomColors
   ''' to False on a new control fires nothing because False is already its default.
   ''' </summary>
   Public Shared ReadOnly UseItemTypeColorsProperty As DependencyProperty = _
   DependencyProperty.Register("UseItemTypeColors", GetType(Boolean), GetType(LogItemView), _
                               New PropertyMetadata(True, AddressOf UseColorsPropertyChanged))

   Public Property UseCustomColors As Boolean
      Get
         Return GetValue(UseCustomColorsProperty)
      End Get
      Set(value As Boolean)
         SetValue(UseCustomColorsProperty, value)
      End Set
   End Property
   Public Shared ReadOnly UseCustomColorsProperty As DependencyProperty =
   DependencyProperty.Register("UseCustomColors", GetType(Boolean), GetType(LogItemView),
                               New PropertyMetadata(False, AddressOf UseColorsPropertyChanged))

   Public Property UseCategoryColors As Boolean
      Get
         Return GetValue(UseCategoryColorsProperty)
      End Get
      Set(value As Boolean)
         SetValue(UseCategoryColorsProperty, value)
      End Set
   End Property
   Public Shared ReadOnly UseCategoryColorsProperty As DependencyProperty =
   DependencyProperty.Register("UseCategoryColors", GetType(Boolean), GetType(LogItemView),
                               New PropertyMetadata(False, AddressOf UseColorsPropertyChanged))

   ''' <summary>
   ''' Shared change handler for the four color properties. It tells them apart by comparing
   ''' e.Property by reference against each registered DependencyProperty, and writes e.NewValue
   ''' into the matching LogItemViewModel property. A change made while ViewModel is Nothing is
   ''' dropped here and is not applied later.
   ''' </summary>
   Private Shared Sub UseColorsPropertyChanged(sender As DependencyObject, e As DependencyPropertyChangedEventArgs)
      ' TryCast yields Nothing for any other DependencyObject, so the handler is inert if it is
      ' ever attached to a different type.
      Dim thisObj As LogItemView = TryCast(sender, LogItemView)
      If (thisObj IsNot Nothing) Then
         If (thisObj.ViewModel IsNot Nothing) Then
            If (e.Property Is UseItemTypeColorsProperty) Then
               ' CType fails if the stored ViewModel is a QaeLogItemViewModel that is not a
               ' LogItemViewModel.
               CType(thisObj.ViewModel, LogItemViewModel).UseItemTypeColors = CType(e.NewValue, Boolean)
            ElseIf (e.Property Is FillEntireItemWithColorProperty) Then
               CType(thisObj.ViewModel, LogItemViewModel).FillEntireItemWithColor = CType(e.NewValue, Boolean)
            ElseIf (e.Property Is UseCustomColorsProperty) Then
               CType(thisObj.ViewModel, LogItemViewModel).UseCustomColors = CType(e.NewValue, Boolean)
            ElseIf (e.Property Is UseCategoryColorsProperty) Then
               CType(thisObj.ViewModel, LogItemViewModel).UseCategoryColors = CType(e.NewValue, Boolean)
            End If
         End If

      End If
   End Sub

   Public Property FillEntireItemWithColor As Boolean
      Get
         Return GetValue(FillEntireItemWithColorProperty)
      End Get
      Set(value As Boolean)
         SetValue(FillEntireItemWithColorProperty, value)
      End Set
   End Property
   ''' <summary>
   ''' Registered after the callback that refers to it. This is fine because the callback only reads
   ''' the field when a property changes, and by then every Shared field has been initialized.
   ''' </summary>
   Public Shared ReadOnly FillEntireItemWithColorProperty As DependencyProperty =
   DependencyProperty.Register("FillEntireItemWithColor", GetType(Boolean), GetType(LogItemView),
                               New PropertyMetadata(False, AddressOf UseColorsPropertyChanged))

   Public Property ShowParentSectionHourMode() As Boolean
      Get
         Return GetValue(ShowParentSectionHourModeProperty)
      End Get
      Set(value As Boolean)
         ' Skips SetValue when the value is unchanged. XAML and bindings call SetValue directly
         ' and bypass this wrapper, so the check only applies to code that assigns the property
         ' itself.
         If Not ShowParentSectionHourMode.Equals(value) Then SetValue(ShowParentSectionHourModeProperty, value)
      End Set
   End Property
   Public Shared ReadOnly ShowParentSectionHourModeProperty As DependencyProperty = _
   DependencyProperty.Register("ShowParentSectionHourMode", GetType(Boolean), GetType(LogItemView), _
                               New PropertyMetadata(True))

   ''' <summary>
   ''' Holds a CurrencyEnum value rather than a symbol string, and defaults to Dollars. Like
   ''' ShowParentSectionHourMode, its setter ignores assignments of the current value.
   ''' </summary>
   Public Property CurrencySymbol() As CurrencyEnum
      Get
         Return GetValue(CurrencySymbolProperty)
      End Get
      Set(value As CurrencyEnum)
         If Not CurrencySymbol.Equals(value) Then SetValue(CurrencySymbolProperty, value)
      End Set
   End Property
   Public Shared ReadOnly CurrencySymbolProperty As DependencyProperty = _
   DependencyProperty.Register("CurrencySymbol", GetType(CurrencyEnum), GetType(LogItemView), _
                               New PropertyMetadata(CurrencyEnum.Dollars))

   ''' <summary>
   ''' ShowCategory through ShowIsDroppable are independent display toggles that all default to
   ''' False and have no change callbacks. They act only through whatever binds to them.
   ''' </summary>
   Public Property ShowCategory() As Boolean
      Get
         Return GetValue(ShowCategoryProperty)
      End Get
      Set(value As Boolean)
         SetValue(ShowCategoryProperty, value)
      End Set
   End Property
   Public Shared ReadOnly ShowCategoryProperty As DependencyProperty = _
   DependencyProperty.Register("ShowCategory", GetType(Boolean), GetType(LogItemView), _
                               New PropertyMetadata(False))

   Public Property ShowType() As Boolean
      Get
         Return GetValue(ShowTypeProperty)
      End Get
      Set(value As Boolean)
         SetValue(ShowTypeProperty, value)
      End Set
   End Property
   Public Shared ReadOnly ShowTypeProperty As DependencyProperty = _
   DependencyProperty.Register("ShowType", GetType(Boolean), GetType(LogItemView), New PropertyMetadata(False))

   Public Property ShowGender() As Boolean
      Get
         Return GetValue(ShowGenderProperty)
      End Get
      Set(value As Boolean)
         SetValue(ShowGenderProperty, value)
      End Set
   End Property
   Public Shared ReadOnly ShowGenderProperty As DependencyProperty = _
   DependencyProperty.Register("ShowGender", GetType(Boolean), GetType(LogItemView), _
                               New PropertyMetadata(False))

   Public Property ShowEra() As Boolean
      Get
         Return GetValue(ShowEraProperty)
      End Get
      Set(value As Boolean)
         SetValue(ShowEraProperty, value)
      End Set
   End Property
   Public Shared ReadOnly ShowEraProperty As DependencyProperty = _
   DependencyProperty.Register("ShowEra", GetType(Boolean), GetType(LogItemView), _
                               New PropertyMetadata(False))

   Public Property ShowMediaId() As Boolean
      Get
         Return GetValue(ShowMediaIdProperty)
      End Get
      Set(value As Boolean)
         SetValue(ShowMediaIdProperty, value)
      End Set
   End Property
   Public Shared ReadOnly ShowMediaIdProperty As DependencyProperty = _
   DependencyProperty.Register("ShowMediaId", GetType(Boolean), GetType(LogItemView), _
                               New PropertyMetadata(False))

   Public Property ShowMediaExtRef() As Boolean
      Get
         Return GetValue(ShowMediaExtRefProperty)
      End Get
      Set(value As Boolean)
         SetValue(ShowMediaExtRefProperty, value)
      End Set
   End Property
   Public Shared ReadOnly ShowMediaExtRefProperty As DependencyProperty = _
   DependencyProperty.Register("ShowMediaExtRef", GetType(Boolean), GetType(LogItemView), _
                               New PropertyMetadata(False))

   Public Property ShowHook() As Boolean
      Get
         Return GetValue(ShowHookProperty)
      End Get
      Set(value As Boolean)
         SetValue(ShowHookProperty, value)
      End Set
   End Property
   Public Shared ReadOnly ShowHookProperty As DependencyProperty = _
   DependencyProperty.Register("ShowHook", GetType(Boolean), GetType(LogItemView), _
                               New PropertyMetadata(False))

   Public Property ShowIsDroppable() As Boolean
      Get
         Return GetValue(ShowIsDroppableProperty)
      End Get
      Set(value As Boolean)
         SetValue(ShowIsDroppableProperty, value)
      End Set
   End Property
   Public Shared ReadOnly ShowIsDroppableProperty As DependencyProperty =
   DependencyProperty.Register("ShowIsDroppable", GetType(Boolean), GetType(LogItemView),
                               New PropertyMetadata(False))

   ''' <summary>
   ''' Despite the Boolean-style name, this holds a LogItemSelectedEnum, so more than two selection
   ''' states are possible. The default is None.
   ''' </summary>
   Public Property IsSelected() As LogItemSelectedEnum
      Get
         Return GetValue(IsSelectedProperty)
      End Get
      Set(value As LogItemSelectedEnum)
         SetValue(IsSelectedProperty, value)
      End Set
   End Property
   Public Shared ReadOnly IsSelectedProperty As DependencyProperty =
   DependencyProperty.Register("IsSelected", GetType(LogItemSelectedEnum), GetType(LogItemView),
                               New PropertyMetadata(LogItemSelectedEnum.None))

End Class
