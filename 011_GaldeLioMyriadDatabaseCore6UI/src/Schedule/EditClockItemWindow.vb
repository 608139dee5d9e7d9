Imports System.Threading.Tasks
Imports System.Windows
Imports System.Windows.Controls
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.Schedule

' The clock editor's dialog for one clock line: a library or media line (its media and options), a
' time marker (its time in the hour), a clock in clock (the clock it plays) or a station rules line
' (the rules it switches to). Each Edit method fills the dialog from the line, shows it, and writes
' the choices back to the line only when OK is pressed.
Namespace Schedule
    Public Class EditClockItemWindow
        Inherits Window

        Private ReadOnly _MyriadDatabase As MyriadDatabase
        Private ReadOnly _StationId As Integer
        Private ReadOnly _SchedulePlusFeaturesEnabled As Boolean
        Private ReadOnly _ListenerRequestsFeatureEnabled As Boolean
        Private ReadOnly _AppCallback As IAppCallback
        Private ReadOnly _Fields As New StackPanel With {.Margin = New Thickness(10)}

        Public Sub New(database As MyriadDatabase, stationId As Integer, schedulePlusFeaturesEnabled As Boolean, listenerRequestsFeatureEnabled As Boolean, appCallback As IAppCallback)
            _MyriadDatabase = database
            _StationId = stationId
            _SchedulePlusFeaturesEnabled = schedulePlusFeaturesEnabled
            _ListenerRequestsFeatureEnabled = listenerRequestsFeatureEnabled
            _AppCallback = appCallback
            Title = ___BRGeneral.GetApplicationTitle()
            SizeToContent = SizeToContent.WidthAndHeight
            MinWidth = 360
            ResizeMode = ResizeMode.NoResize
            ShowInTaskbar = False

            Dim okButton As New Button With {.Content = "_OK", .IsDefault = True, .MinWidth = 80, .Margin = New Thickness(0, 0, 6, 0)}
            AddHandler okButton.Click, Sub() DialogResult = True
            Dim cancelButton As New Button With {.Content = "_Cancel", .IsCancel = True, .MinWidth = 80}
            Dim buttons As New StackPanel With {.Orientation = Orientation.Horizontal, .HorizontalAlignment = HorizontalAlignment.Right, .Margin = New Thickness(10)}
            buttons.Children.Add(okButton)
            buttons.Children.Add(cancelButton)
            Dim layout As New DockPanel
            DockPanel.SetDock(buttons, Dock.Bottom)
            layout.Children.Add(buttons)
            layout.Children.Add(_Fields)
            Content = layout
        End Sub

        Private Function AddLabelled(caption As String, element As FrameworkElement) As FrameworkElement
            _Fields.Children.Add(New TextBlock With {.Text = caption, .Margin = New Thickness(0, 6, 0, 2)})
            _Fields.Children.Add(element)
            Return element
        End Function

        Private Function AddCheckBox(caption As String, isChecked As Boolean) As CheckBox
            Dim box As New CheckBox With {.Content = caption, .IsChecked = isChecked, .Margin = New Thickness(0, 6, 0, 0)}
            _Fields.Children.Add(box)
            Return box
        End Function

        ''' <summary>
        ''' A placeholder or audio line: its title and its lock, trim, drop and request options.
        ''' </summary>
        Public Function EditMediaItem(item As LogItem) As Boolean
            If item Is Nothing Then Return False
            Dim titleBox = CType(AddLabelled("Title", New TextBox With {.Text = item.ItemTitle}), TextBox)
            Dim options = AddLineOptions(item)
            If ShowDialog() <> True Then Return False
            item.ItemTitle = titleBox.Text.Trim()
            options.Invoke()
            Return True
        End Function

        ''' <summary>
        ''' A library line: the media item it plays, chosen from the media browser, and its options.
        ''' </summary>
        Public Function EditLibraryItemAsync(item As LogItem) As Task(Of Boolean)
            If item Is Nothing Then Return Task.FromResult(False)
            Dim mediaId As Integer = item.MediaId
            Dim mediaText As New TextBlock With {.Text = MediaCaption(mediaId, item.ItemTitle)}
            AddLabelled("Media item", mediaText)
            Dim browseButton As New Button With {.Content = "Choose...", .HorizontalAlignment = HorizontalAlignment.Left, .Margin = New Thickness(0, 4, 0, 0), .MinWidth = 80}
            AddHandler browseButton.Click, Sub()
                                               Dim chosen = DbCoreUIShared.BrowseForMediaId(_MyriadDatabase, _StationId, Nothing, Me, Math.Max(mediaId, 0), MediaContentTypesEnum.Audio)
                                               If chosen > 0 Then
                                                   mediaId = chosen
                                                   mediaText.Text = MediaCaption(mediaId, Nothing)
                                               End If
                                           End Sub
            _Fields.Children.Add(browseButton)
            Dim options = AddLineOptions(item)
            If ShowDialog() <> True Then Return Task.FromResult(False)
            item.MediaId = mediaId
            options.Invoke()
            Return Task.FromResult(True)
        End Function

        Private Function MediaCaption(mediaId As Integer, fallback As String) As String
            If mediaId <= 0 Then Return If(fallback, "")
            Dim media = _MyriadDatabase?.Media.ReadItem(mediaId, _StationId, MediaItemAdditionalInfoEnum.Nothing, True, False)
            Return If(media IsNot Nothing, $"{mediaId}: {media.SimpleTitle(True)}", mediaId.ToString())
        End Function

        ''' <summary>
        ''' The lock, trim and drop options, and the request option where the station takes listener
        ''' requests; the returned action writes them back.
        ''' </summary>
        Private Function AddLineOptions(item As LogItem) As Action
            Dim lockedBox = AddCheckBox("Locked", item.IsLocked)
            Dim trimmableBox = AddCheckBox("Trimmable", item.IsTrimmable)
            Dim droppableBox = AddCheckBox("Droppable", item.IsDroppable)
            Dim requestBox = AddCheckBox("Listener request position", item.IsRequestPosition)
            requestBox.Visibility = If(_ListenerRequestsFeatureEnabled, Visibility.Visible, Visibility.Collapsed)
            Return Sub()
                       item.IsLocked = lockedBox.IsChecked = True
                       item.IsTrimmable = trimmableBox.IsChecked = True
                       item.IsDroppable = droppableBox.IsChecked = True
                       If _ListenerRequestsFeatureEnabled Then item.IsRequestPosition = requestBox.IsChecked = True
                   End Sub
        End Function

        ''' <summary>
        ''' A time line (cue point or split id): its minutes and seconds into the hour.
        ''' </summary>
        Public Function EditTimeItem(item As LogItem) As Boolean
            If item Is Nothing Then Return False
            Dim timeBox = CType(AddLabelled("Time in the hour (mm:ss)", New TextBox With {.Text = item.ReferenceDateTimeUtc.ToString("mm\:ss")}), TextBox)
            If ShowDialog() <> True Then Return False
            Dim parts = timeBox.Text.Trim().Split(":"c)
            Dim minutes, seconds As Integer
            If parts.Length = 2 AndAlso Integer.TryParse(parts(0), minutes) AndAlso Integer.TryParse(parts(1), seconds) AndAlso
               minutes >= 0 AndAlso minutes < 60 AndAlso seconds >= 0 AndAlso seconds < 60 Then
                item.ReferenceDateTimeUtc = item.ReferenceDateTimeUtc.Date.Add(New TimeSpan(item.ReferenceDateTimeUtc.Hour, minutes, seconds))
                Return True
            End If
            MessageBox.Show("Enter the time as minutes and seconds, for example 30:00.", Title, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            ' A window is shown as a dialog once; the next attempt uses a fresh one.
            Dim retry As New EditClockItemWindow(_MyriadDatabase, _StationId, _SchedulePlusFeaturesEnabled, _ListenerRequestsFeatureEnabled, _AppCallback) With {.Owner = Owner}
            Return retry.EditTimeItem(item)
        End Function

        ''' <summary>
        ''' A clock in clock line: the station's clock it plays, other than the clock being edited.
        ''' </summary>
        Public Async Function EditClockInClockItemAsync(item As LogItem, currentClockReference As Integer) As Task(Of Boolean)
            If item Is Nothing OrElse _MyriadDatabase Is Nothing Then Return False
            Dim clocks = Await _MyriadDatabase.ScheduleStorage.ReadClockInfosAsync(_StationId, False, False)
            If clocks Is Nothing Then Return False
            Dim choices = clocks.Where(Function(c) c.ClockReference <> currentClockReference).OrderBy(Function(c) c.ClockName).ToList()
            Dim list As New ListBox With {.DisplayMemberPath = NameOf(ClockInfo.ClockName), .ItemsSource = choices, .Height = 240, .MinWidth = 300}
            list.SelectedItem = choices.FirstOrDefault(Function(c) c.ClockReference = CInt(item.Information(1)))
            AddLabelled("Clock", list)
            If ShowDialog() <> True Then Return False
            Dim chosen = TryCast(list.SelectedItem, ClockInfo)
            If chosen Is Nothing Then Return False
            item.Information(1) = chosen.ClockReference
            If chosen.Guid <> Guid.Empty Then item.ItemReference = chosen.Guid.ToString()
            item.ItemTitle = chosen.ClockName
            Return True
        End Function

        ''' <summary>
        ''' A station rules line: the rules set the schedule switches to from that line.
        ''' </summary>
        Public Async Function EditStationRulesItemAsync(item As LogItem) As Task(Of Boolean)
            If item Is Nothing OrElse _MyriadDatabase Is Nothing Then Return False
            Dim rules = Await _MyriadDatabase.ScheduleStorage.ReadStationRulesInformationAsync(_StationId, False, False)
            If rules Is Nothing Then Return False
            Dim choices = rules.OrderBy(Function(r) r.ElementName).ToList()
            Dim list As New ListBox With {.DisplayMemberPath = "ElementName", .ItemsSource = choices, .Height = 240, .MinWidth = 300}
            list.SelectedItem = choices.FirstOrDefault(Function(r) r.ElementReference = CInt(item.Information(1)))
            AddLabelled("Station rules", list)
            If ShowDialog() <> True Then Return False
            Dim chosen = TryCast(list.SelectedItem, MyriadDatabaseCore6.Schedule.Rules.StationRulesInformation)
            If chosen Is Nothing Then Return False
            item.Information(1) = chosen.ElementReference
            If chosen.Guid <> Guid.Empty Then item.ItemReference = chosen.Guid.ToString()
            item.ItemTitle = chosen.ElementName
            Return True
        End Function

    End Class
End Namespace
