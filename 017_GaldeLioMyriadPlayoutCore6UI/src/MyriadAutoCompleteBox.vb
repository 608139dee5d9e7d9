' Extends the Telerik auto-complete box so that the consumer, not the control, supplies
' suggestions. When the search text reaches MinSearchLengthForSuggestions characters, the control
' raises RequestPopulateItems; shorter text clears ItemsSource and closes the drop-down. The inner
' text box is looked up lazily during arrange, and the list box when the drop-down opens. An Enter
' flag, set and cleared by the preview key handlers, suppresses search-text handling while Enter
' is held.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports Telerik.Windows.Controls
Imports Telerik.Windows.Controls.Primitives

Public Class MyriadAutoCompleteBox
    Inherits RadAutoCompleteBox

    ''' <summary>
    ''' Raised only when SearchText is non-null and at least MinSearchLengthForSuggestions
    ''' characters long.
    ''' </summary>
    Event RequestPopulateItems(sender As Object, e As EventArgs)

    Private _textElement As RadWatermarkTextBox
    Private WithEvents _listBox As RadListBox
    Private _virtualStackPanel As VirtualizingStackPanel
    ''' <summary>
    ''' True from the PreviewKeyDown of Enter until its PreviewKeyUp.
    ''' </summary>
    Private _enterKeyDown As Boolean

    Public Sub New()
        ' With 3, "ab" clears the items and closes the drop-down, while "abc" raises
        ' RequestPopulateItems.
        MinSearchLengthForSuggestions = 3
        AllowSuggestions = True
        AutoCompleteMode = AutoCompleteMode.Suggest
        SelectionMode = AutoCompleteSelectionMode.Single
        TextSearchMode = TextSearchMode.StartsWith
    End Sub

    Public Property MinSearchLengthForSuggestions As Integer

    Public Property AllowSuggestions As Boolean

    Private WriteOnly Property TextElement As RadWatermarkTextBox
        Set(value As RadWatermarkTextBox)
            If value IsNot Nothing Then
                _textElement = value
                _textElement.SelectionOnFocus = SelectionOnFocus.SelectAll
                _textElement.Padding = New Thickness(2, 2, 1, 0)
            End If
        End Set
    End Property

    Protected Overrides Function ArrangeOverride(arrangeBounds As Size) As Size
        ' The setter ignores Nothing, so the lookup repeats on each arrange until the templated
        ' text box exists.
        If _textElement Is Nothing Then TextElement = HelperWpf.FindVisualChild(Of RadWatermarkTextBox)(Me)
        Return (MyBase.ArrangeOverride(arrangeBounds))
    End Function

    Protected Overrides Sub OnIsDropDownOpenChanged(isOpen As Boolean)
        MyBase.OnIsDropDownOpenChanged(isOpen)
        If IsDropDownOpen Then
            ' Both lookups run only while the drop-down is open and are cached once they find
            ' something.
            If _listBox Is Nothing Then _listBox = Template.FindName("PART_ListBox", Me)
            If _virtualStackPanel Is Nothing Then _virtualStackPanel = HelperWpf.FindVisualChild(Of VirtualizingStackPanel)(_listBox)
        End If
    End Sub

    Public Sub [Select](start As Integer, length As Integer)
        _textElement?.Select(start, length)
    End Sub

    Private Sub SetItems()
        If SearchText IsNot Nothing AndAlso SearchText.Length >= MinSearchLengthForSuggestions Then
            RaiseEvent RequestPopulateItems(Me, EventArgs.Empty)
        Else
            ItemsSource = Nothing
            IsDropDownOpen = False
        End If
    End Sub

    Private Sub MyriadAutoCompleteBox_SearchTextChanged(sender As Object, e As EventArgs) Handles MyBase.SearchTextChanged
        ' Text changes arriving while Enter is held neither repopulate nor move the caret.
        If _enterKeyDown Then Return
        If AllowSuggestions Then
            SetItems()
        ElseIf _textElement?.Text IsNot Nothing Then
            ' With suggestions off, the caret goes to the end, e.g. "abcd" gives Select(4, 0).
            [Select](_textElement.Text.Length, 0)
        End If
    End Sub

    Private Sub MyriadAutoCompleteBox_KeyUp(sender As Object, e As KeyEventArgs) Handles Me.KeyUp
        ' Down arrow on a closed drop-down re-runs the length check against the current search
        ' text.
        If e.Key = Key.Down AndAlso IsDropDownOpen = False Then SetItems()
    End Sub

    Private Sub MyriadAutoCompleteBox_PreviewKeyDown(sender As Object, e As KeyEventArgs) Handles Me.PreviewKeyDown
        Select Case e.Key
            Case Key.Enter
                _enterKeyDown = True
        End Select
    End Sub

    Private Sub MyriadAutoCompleteBox_PreviewKeyUp(sender As Object, e As KeyEventArgs) Handles Me.PreviewKeyUp
        Select Case e.Key
            Case Key.Enter
                _enterKeyDown = False
        End Select
    End Sub
End Class
