' A WPF dialog for editing the NewsSource passed to its constructor. It closes with DialogResult
' True only after the OK button's checks pass or the user accepts a range warning. The window
' raises PropertyChanged for its own bindings and sets IsEdited whenever the wrapped source raises
' PropertyChanged or the advanced settings dialog returns True. On load it fills any zero capture
' range bound from the widest News media range in the Myriad database. It also warns if the
' configuration file is missing under the News folder's "Sources" subfolder.
Option Strict On
Option Explicit On

Imports System.Windows
Imports GaldeLio.Common6.UI
Imports GaldeLio.MyriadNewsDatabaseCore6.Sources
Imports GaldeLio.MyriadCore6
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadDatabaseCore6
Imports Prism.Commands

Public Class NewsSourceSettingsWindow
    Inherits Window

    Implements ComponentModel.INotifyPropertyChanged

    Public Event PropertyChanged As ComponentModel.PropertyChangedEventHandler Implements ComponentModel.INotifyPropertyChanged.PropertyChanged
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New ComponentModel.PropertyChangedEventArgs(propName))
    End Sub

    Sub New(theSource As NewsSource)
        InitializeComponent()
        Source = theSource
    End Sub

    ''' <summary>
    ''' WithEvents hooks _Source_PropertyChanged to whichever instance is assigned here, and moves
    ''' the handler to the new object on reassignment.
    ''' </summary>
    Private WithEvents _Source As NewsSource
    Public Property Source As NewsSource
        Get
            Return _Source
        End Get
        Set(value As NewsSource)
            ' The Nothing test avoids calling Equals on a null reference, so the first assignment
            ' always goes through.
            If (_Source Is Nothing) OrElse (Not _Source.Equals(value)) Then
                _Source = value
                ' A Nothing property name tells WPF that every property changed, so all bindings
                ' on the window reread the new source's values; command CanExecute states are then
                ' re-raised as well.
                NotifyPropertyChanged(Nothing)
                HelperWpf.RaiseAllDelegateCommandCanExecutes(Me)
            End If
        End Set
    End Property

    Private _IsEdited As Boolean
    Public Property IsEdited As Boolean
        Get
            Return _IsEdited
        End Get
        Set(value As Boolean)
            If _IsEdited.Equals(value) = False Then
                _IsEdited = value
                NotifyPropertyChanged(NameOf(IsEdited))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Prism DelegateCommands built without a CanExecute predicate are always enabled.
    ''' </summary>
    Public ReadOnly Property ShowMyriadNewsRangesCommand As New DelegateCommand(AddressOf ShowMyriadNewsMediaRanges)
    Public ReadOnly Property ShowUsedRangesCommand As New DelegateCommand(AddressOf ShowUsedRanges)
    Public ReadOnly Property EditAdvancedConfigurationCommand As New DelegateCommand(AddressOf EditAdvancedConfiguration)

    Private Sub EditAdvancedConfiguration()
        ' ShowDialog returns a nullable Boolean, and only a True result marks the source as
        ' edited; cancelling or closing the advanced window leaves IsEdited unchanged.
        If (New NewsSourceAdvancedSettingsWindow(Source) With {.Owner = Me}).ShowDialog Then
            IsEdited = True
        End If
    End Sub

    Private Sub NewsSourceSettingsWindow_Loaded(sender As Object, e As Windows.RoutedEventArgs) Handles Me.Loaded
        ' Without this, WPF bindings format numbers and dates with en-US rather than the user's
        ' culture.
        Language = Markup.XmlLanguage.GetLanguage(System.Threading.Thread.CurrentThread.CurrentCulture.Name)
        HelperWpf.RemoveWindowControlBoxes(Me)
        ' SuggestMediaRange is an Async Sub, so the rest of this handler runs without waiting for
        ' the ranges to be read.
        SuggestMediaRange()
        ' Only a source with a positive Reference is checked. For example, News folder D:\News and
        ' file a.xml give D:\News\Sources\a.xml.
        If Source.Reference > 0 Then
            Const RootFolder As String = "Sources"
            Dim theFile As String = IO.Path.Combine(Source.NewsDatabase.FileLocations.News, RootFolder, Source.ConfigurationFile)
            If IO.File.Exists(theFile) = False Then MessageBox.Show($"The configuration file '{theFile}' was not found.", GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        End If
    End Sub

    ''' <summary>
    ''' Runs once the native window handle exists, which the background hook needs, and only under
    ''' the dark theme.
    ''' </summary>
    Protected Overrides Sub OnSourceInitialized(e As EventArgs)
        If TelerikMethods.Current.IsDarkTheme Then
            BackgroundColourManager.HookWindowForBackground(Me)
        End If
    End Sub

    ''' <summary>
    ''' Range values filled in by SuggestMediaRange also count as edits if the source raises
    ''' PropertyChanged for them.
    ''' </summary>
    Private Sub _Source_PropertyChanged(sender As Object, e As ComponentModel.PropertyChangedEventArgs) Handles _Source.PropertyChanged
        IsEdited = True
    End Sub

    Private Sub CancelButton_Click(sender As Object, e As Windows.RoutedEventArgs) Handles CancelButton.Click
        ' Setting DialogResult closes the modal window, and ShowDialog returns False to the
        ' caller.
        DialogResult = False
    End Sub

    Private Async Sub ShowMyriadNewsMediaRanges()
        Try
            Dim theMediaRanges = Await Source.NewsDatabase.MyriadDatabase.Media.ReadMediaRangesAsync
            Dim myriadNewsRanges = theMediaRanges.Where(Function(r) (r.ItemType = MediaItemTypes.News))
            Dim theText As String
            If Not myriadNewsRanges.Any Then
                theText = "There are no Media ranges configured in the Myriad Database."
            Else
                ' For example, a range with StartId 1000 and EndId 1999 becomes "Media Id 1000 to
                ' 1999".
                Dim rangeDescList = myriadNewsRanges.Select(Function(r) $"Media Id {r.StartId.ToInvariantString} to {r.EndId.ToInvariantString}")
                Dim mediaString = EnumDescription(CType(MediaItemTypes.News, MediaItemTypes))
                theText = $"The following {mediaString} ranges are configured in the Myriad Database:{Environment.NewLine}{Environment.NewLine}" & Join(rangeDescList.ToArray, Environment.NewLine)
            End If
            MessageBox.Show(theText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Information)
        Catch ex As Exception
            ReportError("reading Media ranges from the Myriad Database", ex, False)
        End Try
    End Sub

    Private Async Sub ShowUsedRanges()
        Try
            Dim usedRanges = Await Source.NewsDatabase.ReadNewsSourceRangesAsync(Source.Reference)
            Dim theText As String
            If Not usedRanges.Any Then
                theText = "There are no Media ranges already in use."
            Else
                ' Each tuple is shown as its first item followed by the other two in parentheses.
                Dim descriptions = usedRanges.Select(Function(r) $"{r.Item1} - ({r.Item2} - {r.Item3})")
                theText = $"The following Media ranges are already in use:{Environment.NewLine}{Environment.NewLine}" & Join(descriptions.ToArray, Environment.NewLine)
            End If
            MessageBox.Show(theText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Information)
        Catch ex As Exception
            ReportError("reading Media ranges already in use by News Sources", ex, False)
        End Try
    End Sub

    ''' <summary>
    ''' Checks run in order, and the first failure shows a message and keeps the window open.
    ''' Exceptions are caught here because an Async Sub handler has no caller to receive them.
    ''' </summary>
    Private Async Sub OkButton_Click(sender As Object, e As Windows.RoutedEventArgs) Handles OkButton.Click
        Try
        If String.IsNullOrWhiteSpace(Source.Name) Then
            MessageBox.Show("The Source Name cannot be empty.", GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        ElseIf String.IsNullOrEmpty(Source.ConfigurationFile) Then
            MessageBox.Show("No Configuration file specified.", GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
        Else
            Const RootFolder As String = "Sources"
            Dim theFile As String = IO.Path.Combine(Source.NewsDatabase.FileLocations.News, RootFolder, Source.ConfigurationFile)
            If CheckFileExists(theFile) = False Then
                MessageBox.Show($"The Configuration file '{theFile}' was not found.", GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
            ElseIf Source.MediaRangeStartId > 0 AndAlso Source.MediaRangeEndId > 0 Then     ' Only if both are set
                ' Equal bounds are rejected too; for example, 500 to 500 fails.
                If Source.MediaRangeStartId >= Source.MediaRangeEndId Then
                    MessageBox.Show("The Capture Media range Start ID must be less than the Capture Media range End ID.", GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Exclamation)
                Else
                    Dim theMediaRanges = Await Source.NewsDatabase.MyriadDatabase.Media.ReadMediaRangesAsync
                    ' A Nothing result from the read is treated as an empty list, so the loop
                    ' finds nothing and the user is asked whether to save.
                    Dim myriadNewsRanges = If(theMediaRanges, New List(Of MediaRange)).Where(Function(r) (r.ItemType = MediaItemTypes.News)).ToList
                    Dim isWithin As Boolean = False
                    For Each mediaRange In myriadNewsRanges
                        ' The capture range must fit inside a single range: 1200–1300 is within
                        ' 1000–1999, but 1900–2100 fails even if another range starts at 2000.
                        If (Source.MediaRangeStartId >= mediaRange.StartId) AndAlso (Source.MediaRangeEndId <= mediaRange.EndId) Then
                            isWithin = True
                            Exit For
                        End If
                    Next
                    ' The question appears only when the range is not within any News range;
                    ' answering No keeps the dialog open, and Yes closes it with True.
                    If Not isWithin AndAlso MessageBox.Show($"The Capture Media range of {Source.MediaRangeStartId.ToInvariantString} to {Source.MediaRangeEndId.ToInvariantString} is not entirely within any Media Range for {EnumDescription(CType(MediaItemTypes.News, MediaItemTypes))}.  Do you want to save anyway ?", GetApplicationTitle, MessageBoxButton.YesNo, MessageBoxImage.Question) = MessageBoxResult.No Then
                        ' Do not close
                    Else
                        DialogResult = True
                    End If
                End If
            Else
                DialogResult = True
            End If
        End If
        Catch ex As Exception
            ReportError("checking the News Source settings", ex, False)
        End Try
    End Sub

    Private Async Sub SuggestMediaRange()
        Try
            ' Skips the suggestion when the source or either database is missing.
            If Source?.NewsDatabase?.MyriadDatabase IsNot Nothing Then
                Dim theMediaRanges = Await Source.NewsDatabase.MyriadDatabase.Media.ReadMediaRangesAsync
                Dim myriadNewsRanges = theMediaRanges.Where(Function(r) (r.ItemType = MediaItemTypes.News))
                ' Picks the widest News range. For example, 100–199 (width 99) loses to 1000–1999
                ' (width 999); ties keep the first in read order, and Nothing is returned when
                ' there are no News ranges.
                Dim myriadNewsRange = myriadNewsRanges.OrderByDescending(Function(r) (r.EndId - r.StartId)).FirstOrDefault
                If myriadNewsRange IsNot Nothing Then
                    ' Each bound is filled only when zero, so an existing start can be kept while
                    ' a zero end is taken from the suggestion.
                    If Source.MediaRangeStartId = 0 Then Source.MediaRangeStartId = myriadNewsRange.StartId
                    If Source.MediaRangeEndId = 0 Then Source.MediaRangeEndId = myriadNewsRange.EndId
                End If
            End If
        Catch ex As Exception
            ReportError("reading Media ranges from the Myriad Database", ex, False)
        End Try
    End Sub

End Class
