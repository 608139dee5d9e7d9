Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Data
Imports GaldeLio.MyriadDatabaseCore6.Adverts

''' <summary>
''' Edits the advert line in its DataContext (an AdvertLine, or the first of a list of them): the
''' dates it runs between, its position in the break, whether it may share a break with the same
''' contact or advert, and its tail item. Every change raises Edited. The database is what the
''' owning editor works on.
''' </summary>
Public Class AdvertLineControl
    Inherits UserControl

    Public Event Edited(sender As Object, e As EventArgs)

    Private ReadOnly _Panel As New StackPanel
    Private _Line As AdvertLine

    Public Sub New()
        AddRow("Start date", New DatePicker, DatePicker.SelectedDateProperty, "StartDateLocal")
        AddRow("End date", New DatePicker, DatePicker.SelectedDateProperty, "EndDateLocal")
        AddRow("Position in break", New ComboBox With {.ItemsSource = EnumComboItems(GetType(AdvertLine.PositionInBreakEnum)), .SelectedValuePath = "EnumValue"}, ComboBox.SelectedValueProperty, NameOf(AdvertLine.PositionInBreak))
        AddRow(Nothing, New CheckBox With {.Content = "Allow contact collisions"}, CheckBox.IsCheckedProperty, NameOf(AdvertLine.AllowContactCollisions))
        AddRow(Nothing, New CheckBox With {.Content = "Allow advert collisions"}, CheckBox.IsCheckedProperty, NameOf(AdvertLine.AllowAdvertCollisions))
        AddRow(Nothing, New CheckBox With {.Content = "Use tail media item"}, CheckBox.IsCheckedProperty, NameOf(AdvertLine.UseTailMediaItem))
        AddRow("Tail media ID", New TextBox, TextBox.TextProperty, NameOf(AdvertLine.TailMediaId))
        Content = _Panel
        AddHandler DataContextChanged, Sub() SetLine(FindLine(DataContext))
    End Sub

    Public Property MyriadDatabase As MyriadDatabase

    ''' <summary>The dates are held in UTC; the pickers show local dates.</summary>
    Private Class LocalDateConverter
        Implements IValueConverter

        Public Function Convert(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object Implements IValueConverter.Convert
            Return CDate(value).ToLocalTime.Date
        End Function

        Public Function ConvertBack(value As Object, targetType As Type, parameter As Object, culture As Globalization.CultureInfo) As Object Implements IValueConverter.ConvertBack
            If value Is Nothing Then Return Binding.DoNothing
            Dim day = CDate(value).Date
            ' An end date runs to the last second of its day.
            If CStr(parameter) = "End" Then day = day.AddDays(1).AddSeconds(-1)
            Return day.ToUniversalTime
        End Function
    End Class

    Private Sub AddRow(caption As String, editor As FrameworkElement, editorProperty As DependencyProperty, path As String)
        Dim binding As New Binding With {.Mode = BindingMode.TwoWay, .UpdateSourceTrigger = UpdateSourceTrigger.PropertyChanged}
        Select Case path
            Case "StartDateLocal"
                binding.Path = New PropertyPath(NameOf(AdvertLine.StartDateUtc))
                binding.Converter = New LocalDateConverter
            Case "EndDateLocal"
                binding.Path = New PropertyPath(NameOf(AdvertLine.EndDateUtc))
                binding.Converter = New LocalDateConverter
                binding.ConverterParameter = "End"
            Case Else
                binding.Path = New PropertyPath(path)
        End Select
        editor.SetBinding(editorProperty, binding)
        editor.Margin = New Thickness(0, 2, 0, 2)
        If caption Is Nothing Then
            _Panel.Children.Add(editor)
        Else
            Dim row As New DockPanel
            Dim label As New TextBlock With {.Text = caption, .Width = 120, .VerticalAlignment = VerticalAlignment.Center}
            DockPanel.SetDock(label, Dock.Left)
            row.Children.Add(label)
            row.Children.Add(editor)
            _Panel.Children.Add(row)
        End If
    End Sub

    Private Shared Function FindLine(context As Object) As AdvertLine
        Dim line = TryCast(context, AdvertLine)
        If line Is Nothing AndAlso TypeOf context Is IEnumerable(Of AdvertLine) Then line = CType(context, IEnumerable(Of AdvertLine)).FirstOrDefault
        Return line
    End Function

    Private Sub SetLine(line As AdvertLine)
        If _Line IsNot Nothing Then RemoveHandler _Line.PropertyChanged, AddressOf Line_PropertyChanged
        _Line = line
        _Panel.DataContext = line
        _Panel.IsEnabled = line IsNot Nothing
        If _Line IsNot Nothing Then AddHandler _Line.PropertyChanged, AddressOf Line_PropertyChanged
    End Sub

    Private Sub Line_PropertyChanged(sender As Object, e As ComponentModel.PropertyChangedEventArgs)
        RaiseEvent Edited(Me, EventArgs.Empty)
    End Sub

End Class
