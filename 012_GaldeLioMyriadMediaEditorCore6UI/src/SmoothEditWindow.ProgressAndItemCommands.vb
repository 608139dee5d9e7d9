Imports System.Collections.ObjectModel
Imports System.IO
Imports System.Windows
Imports System.Windows.Interop
Imports System.Windows.Media.Imaging
Imports GaldeLio.Common6
Imports GaldeLio.MyriadMediaEditorCore6.UI.My.Resources
Imports GaldeLio.MyriadCore6.Media
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.Adverts
Imports GaldeLio.MyriadDatabaseCore6.UI
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.MyriadMediaEditorCore6.UI.SmoothEdit
Imports GaldeLio.MyriadPlayoutCore6.UI
Imports Microsoft.Win32
Imports Prism.Commands

Partial Public Class SmoothEditWindow
    Inherits Window
    Implements IJogable
    Implements ComponentModel.INotifyPropertyChanged

#Region "Privates"

#End Region

#Region " Progress Bar "

    ''' <summary>
    ''' Indicates whether the progress bar should be displayed
    ''' </summary>
    Public Property ProgressVisible As Boolean
        Get
            Return _ProgressVisible
        End Get
        Private Set(value As Boolean)
            If Not _ProgressVisible.Equals(value) Then
                _ProgressVisible = value
                NotifyPropertyChanged("ProgressVisible")
                HelperWpf.Refresh(SmoothEditForm)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets whether a gain scan is in progress and media operations should be blocked
    ''' </summary>
    ''' <remarks>This is exposed so that the media library window can be prevented from opening/de-activating a media item while this is true</remarks>
    Public Property IsScanningForGain As Boolean
        Get
            Return _IsScanningForGain
        End Get
        Set(value As Boolean)
            If Not _IsScanningForGain.Equals(value) Then
                _IsScanningForGain = value
                NotifyPropertyChanged("IsScanningForGain")
                'Anything that comes from eg the media library edit button is disabled by IsWorking
            End If
        End Set
    End Property

    ''' <summary>
    ''' Method to 'reuse' code everywhere
    ''' </summary>
    ''' <remarks></remarks>
    ''' <param name="progressCaption"></param>
    Private Sub DisplayProgressBar(progressCaption As String)
        ' VB compares Nothing as equal to "", so a Nothing caption also gets the default text.
        If progressCaption = "" Then
            progressCaption = GeneralResources.UpdatingText
        End If
        Progress.CurrentActionProgress = 0
        Progress.CurrentActionCaption = progressCaption
        Progress.CurrentActionSuccess = ProgressItem.SuccessEnum.NotSet
        Progress.ShowSuccess = False
        'last so that the others can be reset:
        ProgressVisible = True
    End Sub

    ''' <summary>
    ''' Method to 'reuse' code everywhere
    ''' </summary>
    Private Sub HideProgressBar()
        'This doesn't necessarily have to occur in this order,
        'but we'll place it here to reset all variables
        ProgressVisible = False
        Progress.CurrentActionProgress = 0
        Progress.CurrentActionCaption = ""
        Progress.CurrentActionSuccess = ProgressItem.SuccessEnum.NotSet
        Progress.ShowSuccess = False
    End Sub

#End Region

    ''' <summary>
    ''' The caption for the window title
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks>Has its own raise here so it works in all cases</remarks>
    Public Property WindowCaption As String
        Get
            Return _WindowCaption
        End Get
        Set(value As String)
            ' The Nothing test avoids calling Equals on Nothing and makes the first assignment
            ' always raise.
            If _WindowCaption Is Nothing OrElse Not _WindowCaption.Equals(value) Then
                _WindowCaption = value
                NotifyPropertyChanged("WindowCaption")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Sets the caption based on whether we're creating or editing, or neither
    ''' </summary>
    Private Sub UpdateCaption()
        ' With no item the caption is left as it is.
        If MediaItem Is Nothing Then
            'Deal later, just in case available
        Else
            Const EditModeCaption As String = ""
            With _MediaItem
                If .MediaId = 0 And .MediaLocation = "" Then
                    'This may well be a placeholder MediaItem that hasn't supplied either id or location yet - don't throw scariness yet
                    WindowCaption = EditModeCaption
                ' The caption has the form "id: title" plus an optional suffix. For example id 42
                ' with title Jingle starts "42: Jingle".
                ElseIf .MediaId > 0 Then
                    WindowCaption = EditModeCaption & String.Format("{0}: {1} {2}", .MediaId.ToString, .ItemTitle, If(_OpenEditorMode <> EditMediaTypeEnum.Preview, " - " & GeneralResources.PreviewTabCaptionText, ""))
                Else
                    ' This is reached for a negative id, or for id 0 with a location, and it shows
                    ' the location alone.
                    WindowCaption = EditModeCaption & .MediaLocation
                End If
            End With
        End If

    End Sub

    Public Property IsLoading As Boolean
        Get
            Return _IsLoading
        End Get
        Private Set(value As Boolean)
            If Not _IsLoading.Equals(value) Then
                _IsLoading = value
                ' _ViewModel must already be assigned before IsLoading first changes, or this line
                ' throws. The loading state is mirrored into the view model on every change.
                _ViewModel.IsLoading = value

                NotifyPropertyChanged("IsLoading")

                'Update all delegate commands bound to whether we're doing a large scale process
                HelperWpf.RaiseAllDelegateCommandCanExecutes(Me)

                ' GetProperties returns only public properties, so only commands exposed through
                ' public properties are refreshed here. IsSubclassOf excludes a property declared
                ' exactly as DelegateCommandBase, and commands that are still Nothing are skipped.
                Dim properties As New List(Of Reflection.PropertyInfo)(GetType(SmoothEditWindow).GetProperties)

                For Each prop As Reflection.PropertyInfo In properties
                    If prop.PropertyType.IsSubclassOf(GetType(DelegateCommandBase)) Then
                        Dim cmd As DelegateCommandBase = CType(prop.GetValue(Me, Nothing), DelegateCommandBase)
                        If cmd IsNot Nothing Then
                            cmd.RaiseCanExecuteChanged()
                        End If
                    End If
                Next

                ' Title suggestions are turned off for as long as loading lasts and come back when
                ' it ends. ItemTitleTextBox must exist before IsLoading changes.
                ItemTitleTextBox.AllowSuggestions = Not _IsLoading
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns whether we're NOT doing a longscale loading process
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>ONLY PRIVATE as this is used to auto-control the CanExecute of some RelayCommands. If it's a button invisible in this context then, when false, it will 
    ''' disable the button without 'Public' being explicitly used depending on where it's visible.
    ''' However other processes that do NOT tie it to the UI/press button will never watch their IsWorking off  which is rather the point... so that you .CanExecute in code
    ''' as to whether to proceed.
    ''' If any button public shows then it should be covered in its own Can (this will vary depending on whether it's a media item window or an existing window)</remarks>
    Private Function IsNotLoading() As Boolean
        Return Not _IsLoading
    End Function

    ''' <summary>
    ''' The command used to save the media item and close the form
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SaveCloseCommand As DelegateCommand
        Get
            Return _SaveCloseCommand
        End Get
        Set(value As DelegateCommand)
            _SaveCloseCommand = value
        End Set
    End Property

    ''' <summary>
    ''' Indicates if we are currently working on an operation. The form will be unresponsive while true.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property IsWorking As Boolean
        Get
            Return _IsWorking
        End Get
        Set(value As Boolean)
            If Not _IsWorking.Equals(value) Then
                _IsWorking = value
                NotifyPropertyChanged("IsWorking")

                HelperWpf.RaiseAllDelegateCommandCanExecutes(Me)

            End If
        End Set
    End Property

    ''' <summary>
    ''' This command is used to save changes to the media item
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property SaveMediaItemCommand As DelegateCommand
        Get
            Return _SaveMediaItemCommand
        End Get
        Set(value As DelegateCommand)
            _SaveMediaItemCommand = value
        End Set
    End Property

    Private Function CanSaveMediaItem() As Boolean
        ' Saving is blocked while loading, even when edits exist.
        If _IsLoading Then Return False
        Return _IsEdited
    End Function

    ''' <summary>
    ''' Update <see cref="_MediaItem.RelatedMediaItems"/> from the view model
    ''' </summary>
    Private Sub UpdateRelatedItemsFromViewModel()
        ' The new list is built first so that RelatedMediaItems is only cleared and refilled after
        ' the whole loop has run.
        Dim relatedItems As New List(Of MediaItem)
        For Each item As MediaItemViewModel In _RelatedMediaItemsViewModel
            Dim perStationVM As PerStationMediaItemViewModel = TryCast(item, PerStationMediaItemViewModel)
            ' Only per-station entries with a non-zero MediaId are kept. Other view model types
            ' and entries without an id are dropped from RelatedMediaItems.
            If perStationVM IsNot Nothing AndAlso perStationVM.MediaId <> 0 Then
                'Have a real item, add it to the collection
                item.MediaItem.RelatedMediaItemStationId = perStationVM.StationInfo.Model.StationId
                relatedItems.Add(item.MediaItem)
            End If
        Next item
        _MediaItem.RelatedMediaItems.Clear()
        _MediaItem.RelatedMediaItems.AddRange(relatedItems)


        CheckAndUpdateTimes(False)
    End Sub


    ''' <summary>
    ''' Returns False when the user declines a prompt or is told to fix something. Hard errors throw
    ''' ArgumentException instead, so callers must catch them. Only the first advert line of each
    ''' station is checked.
    ''' </summary>
    Private Function ValidateAdvert() As Boolean
        'Check for early trap situations
        For Each details As MediaItemPerStationDetails In ViewModel.MediaItemPerStationDetails
            If details.HasAdvertLines Then
                'Should only have one, but this allows to either find it when we're sure there's one there
                'or "NOT find" and deal with it
                Dim advertLine As AdvertLine = details.AdvertLines.FirstOrDefault
                If advertLine IsNot Nothing Then
                    'Check that the start and end make sense
                    If advertLine.StartDateUtc >= advertLine.EndDateUtc Then
                        Throw New ArgumentException(String.Format(PlayoutStringResources.AdvertStartDateIsNotBeforeEndDateForStationValueErrorText, details.StationInfoViewModel.Model.StationName))
                    End If

                    Dim campaignRunTime As TimeSpan = RoundUpToSecond(advertLine.EndDateUtc - advertLine.StartDateUtc)
                    ' The comparison is <=, so a campaign of exactly one hour still prompts.
                    If campaignRunTime <= TimeSpan.FromHours(1) Then
                        If MessageBox.Show(String.Format(PlayoutStringResources.AdvertStartDateToEndDateDurationIsOnlyValueSaveAnywayPromptText, campaignRunTime), GetApplicationTitle, MessageBoxButton.YesNo, MessageBoxImage.Question) = MessageBoxResult.No Then
                            Return False
                        End If
                    End If

                    'check tail media item assignment:
                    Select Case advertLine.PositionInBreak
                        Case AdvertLine.PositionInBreakEnum.First
                            ' Only a first-in-break advert can use a tail item, and it then needs
                            ' a positive TailMediaId.
                            If advertLine.UseTailMediaItem AndAlso advertLine.TailMediaId <= 0 Then
                                MessageBox.Show(PlayoutStringResources.SpecifiedToUseTailMediaItemButNotSetWhichErrorText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
                                Return False
                            End If
                        Case Else
                            If advertLine.UseTailMediaItem Then
                                ' No is the default button. Answering Yes changes the advert line
                                ' itself by clearing UseTailMediaItem, so validation can alter the
                                ' data being saved.
                                If MessageBox.Show(PlayoutStringResources.YouHaveSpecifiedTailMediaItemThatCanOnlyBeUsedAdvertSetToBeFirstInBreakAreYouSureYouWantToContinueQuestionText, GetApplicationTitle, MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then
                                    Return False
                                Else
                                    advertLine.UseTailMediaItem = False
                                End If
                            End If
                    End Select


                    Dim weekAssignment As AdvertLineWeekAssignment = advertLine.Settings.WeekAssignment
                    For Each dayAssignment As AdvertLineDayAssignment In weekAssignment.Days
                        ' Slots A to F are walked by character code, and slot - Asc("A") + 1 gives
                        ' the 1-based Choose index. For example "C" is 67, so 67 - 65 + 1 = 3
                        ' picks CRangeRequiredPlays.
                        For slot As Integer = Asc("A") To Asc("F")
                            ' A slot counts as selected when any hour of that day carries the slot
                            ' letter.
                            If dayAssignment.Hours.Where(Function(h) h.RequiredPlays = Chr(slot)).FirstOrDefault IsNot Nothing Then
                                'Are selected

                                Dim count As Integer? = Choose(slot - Asc("A") + 1, dayAssignment.ARangeRequiredPlays, dayAssignment.BRangeRequiredPlays, dayAssignment.CRangeRequiredPlays,
                                                       dayAssignment.DRangeRequiredPlays, dayAssignment.ERangeRequiredPlays, dayAssignment.FRangeRequiredPlays)
                                ' A selected slot with no count, or a count of zero or less, is a
                                ' hard error that throws rather than prompting.
                                If count Is Nothing OrElse count <= 0 Then
                                    Throw New ArgumentException(String.Format(PlayoutStringResources.AdvertHourRestrictionsUseRangeButNoCountSpecifiedText, dayAssignment.DayOfWeekCaption, details.StationInfoViewModel.Model.StationName, Chr(slot).ToString))
                                End If
                                ' A count of 100 or more is allowed only after the user confirms
                                ' it.
                                If count >= 100 Then
                                    If MessageBox.Show(String.Format(PlayoutStringResources.AdvertHourRestrictionsSpecifiesLargeValueSaveAnywayPromptText, dayAssignment.DayOfWeekCaption, details.StationInfoViewModel.Model.StationName, count.Value, Chr(slot).ToString), GetApplicationTitle, MessageBoxButton.YesNo, MessageBoxImage.Question) = MessageBoxResult.No Then
                                        Return False
                                    End If
                                End If
                            End If
                        Next slot
                    Next dayAssignment
                End If
            End If
        Next details
        Return True
    End Function
#Region "Delete"

    ''' <summary>
    ''' The command used to delete the media item from the database
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property DeleteMediaItemCommand As DelegateCommand
        Get
            Return _DeleteMediaItemCommand
        End Get
        Set(value As DelegateCommand)
            _DeleteMediaItemCommand = value
        End Set
    End Property

    Private Function CanDeleteMediaItem() As Boolean
        Return Not _IsLoading
    End Function

    Private Sub DeleteMediaItem()
        DeleteMediaItemAsync()
    End Sub

#End Region

#Region " Version Control "

    ''' <summary>
    ''' Indicates if there are previous versions for this media item
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property HasPreviousVersions As Boolean
        Get
            Return _HasPreviousVersions
        End Get
        Set(value As Boolean)
            If Not _HasPreviousVersions.Equals(value) Then
                _HasPreviousVersions = value
                NotifyPropertyChanged("HasPreviousVersions")
            End If
        End Set
    End Property

    ''' <summary>
    ''' The command used to expose previous versions of this media item
    ''' Must be disabled if the system is not configured to recycle deleted media, otherwise there'll be no previous versions table
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ShowPreviousVersionsCommand As DelegateCommand
        Get
            Return _ShowPreviousVersionsCommand
        End Get
    End Property

    Private Function CanShowPreviousVersions() As Boolean
        ' If any link in the settings chain is missing, the command is disabled instead of
        ' throwing.
        If _MyriadDatabase?.DatabaseSettings?.Media Is Nothing Then Return False
        Return _MyriadDatabase.DatabaseSettings.Media.RecycleDeletedMedia
    End Function

#End Region

#Region " Waveform "
    ''' <summary>
    ''' Fired by Controller events window.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property DisplayWaveformCommand As DelegateCommand(Of EditMediaTypeEnum?)
        Get
            Return _DisplayWaveformCommand
        End Get
        Set
            _DisplayWaveformCommand = value
        End Set
    End Property

    ''' <summary>
    ''' The text color
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property TextColorBrush As System.Windows.Media.Brush
        Get
            Return _TextColorBrush
        End Get
        Set(value As System.Windows.Media.Brush)
            ' The Nothing test avoids calling Equals on Nothing and makes the first assignment
            ' always raise.
            If _TextColorBrush Is Nothing OrElse Not _TextColorBrush.Equals(value) Then
                _TextColorBrush = value
                NotifyPropertyChanged("TextColorBrush")
            End If
        End Set
    End Property

#End Region

#Region " Images "

    ''' <summary>
    ''' The command used to import new image paths
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ImportImageCommand As DelegateCommand
        Get
            Return _ImportImageCommand
        End Get
        Set(value As DelegateCommand)
            _ImportImageCommand = value
        End Set
    End Property

    ''' <summary>
    ''' Import an image into the database
    ''' </summary>
    Private Sub ImportImage()
        ' Images are stored against MediaId, so the item must already be saved before any image
        ' can be added.
        If _MyriadDatabase Is Nothing OrElse _MediaItem Is Nothing Then
            Exit Sub
        ElseIf Not _MediaItem.SavedInDatabase Then
            MessageBox.Show(PlayoutStringResources.MustSaveThisItemBeforeYouCanAddImagesText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Information)
            Exit Sub
        End If

        Dim fileDialog As New OpenFileDialog
        ' The comparison ignores case. Any extension other than JPG or GIF, including JPEG, falls
        ' through to the bitmap filter. DefaultImageFileExtension must not be Nothing, or ToUpper
        ' throws.
        Select Case _MyriadDatabase.DatabaseSettings.Media.DefaultImageFileExtension.ToUpper
            Case "JPG"
                'jpg
                fileDialog.Filter = "JPEG Files (*.jpg;*.jpe;*.jpeg)|*.jpg;*.jpe;*.jpeg|All Files (*.*)|*.*"
                fileDialog.FileName = "*.JPG"
                fileDialog.DefaultExt = "JPG"

            Case "GIF"
                'gif
                fileDialog.Filter = "GIF Files (*.gif)|*.gif|All Files (*.*)|*.*"
                fileDialog.FileName = "*.GIF"
                fileDialog.DefaultExt = "GIF"

            Case Else
                'bmp
                fileDialog.Filter = "Bitmap Files (*.bmp)|*.bmp|All Files (*.*)|*.*"
                fileDialog.FileName = "*.BMP"
                fileDialog.DefaultExt = "BMP"

        End Select
        fileDialog.FilterIndex = 0
        fileDialog.Title = MyriadDatabaseCore6.My.Resources.DatabaseResources.SelectAnImageToImportColonText
        fileDialog.CheckFileExists = True
        fileDialog.Multiselect = True


        ' A Nothing dialog result is treated as confirmed.
        If fileDialog.ShowDialog(Me).GetValueOrDefault(True) Then
            Dim filenames As String() = fileDialog.FileNames
            fileDialog = Nothing


            Using New WaitCursor
                For Each filename As String In filenames
                    ' The position is the current image count plus one, and the count is read
                    ' again for each file, so a failed import (Nothing) does not use up a number.
                    ' With 2 existing images and 3 files where the second fails, the first and
                    ' third files get positions 3 and 4.
                    Dim itemImage As MediaImage = _MyriadDatabase.Media.ImportImageForMediaItem(_MediaItem.MediaId, filename, _MediaItem.ImageLocations.Count + 1, False)
                    If itemImage IsNot Nothing Then
                        _MediaItem.ImageLocations.Add(itemImage)
                    End If
                Next filename
            End Using
            'Update the last-changed field of the underlying media item
            _MyriadDatabase.Media.WriteItemLastUpdatedAsync(_MediaItem.MediaId, Date.UtcNow, False)
        End If


    End Sub

    ''' <summary>
    ''' The command used to remove an image
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property RemoveImageCommand As DelegateCommand(Of MediaImage)
        Get
            Return _RemoveImageCommand
        End Get
        Set(value As DelegateCommand(Of MediaImage))
            _RemoveImageCommand = value
        End Set
    End Property

    Private Function CanRemoveImage(mediaImage As MediaImage) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' The command used to paste an image from the clipboard
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property PasteImageCommand As DelegateCommand
        Get
            Return _PasteImageCommand
        End Get
        Set(value As DelegateCommand)
            _PasteImageCommand = value
        End Set
    End Property

    Private Function CanPasteImage() As Boolean
        Try
            ' Reading the clipboard can throw, and any exception simply means pasting is not
            ' offered.
            Return (Clipboard.GetData(DataFormats.Bitmap) IsNot Nothing)
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Paste an image into the database
    ''' </summary>
    Private Sub PasteImage()
        If _MyriadDatabase Is Nothing OrElse _MediaItem Is Nothing Then
            Exit Sub
        ElseIf Not _MediaItem.SavedInDatabase Then
            MessageBox.Show(PlayoutStringResources.MustSaveThisItemBeforeYouCanAddImagesText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Information)
            Exit Sub
        End If

        Try
            ' Only an InteropBitmap is handled. Any other clipboard content makes the paste do
            ' nothing.
            Dim interopBitmap As InteropBitmap = TryCast(Clipboard.GetData(DataFormats.Bitmap), InteropBitmap)
            If interopBitmap IsNot Nothing Then
                Using New WaitCursor
                    Using stream As New MemoryStream
                        'Write the image to a stream
                        Try
                            ' Clipboard images are always re-encoded as JPEG, whatever
                            ' DefaultImageFileExtension says.
                            Dim enc As New JpegBitmapEncoder
                            enc.Frames.Add(BitmapFrame.Create(interopBitmap))
                            enc.Save(stream)
                        Catch ex As Exception
                            AppendException2(ex)
                            ' Exit Sub inside the Using blocks still disposes the stream and the
                            ' wait cursor. Encoding failures are only logged, with no message
                            ' shown to the user.
                            Exit Sub
                        End Try
                        ' Saving leaves the stream position at the end, so it must be rewound or
                        ' the import would read nothing.
                        stream.Seek(0, SeekOrigin.Begin)
                        Dim result As ObjectResult(Of MediaImage) = _MyriadDatabase.Media.ImportImageForMediaItemFromStream(_MediaItem.MediaId, stream, _MediaItem.ImageLocations.Count + 1)
                        ' A failure message takes precedence over any result. If result is
                        ' Nothing, both tests come out false and nothing is shown.
                        If result?.FailOrExceptionMessage > "" Then
                            MessageBox.Show(result.FailOrExceptionMessage, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Warning)
                        ElseIf result?.Result IsNot Nothing Then
                            _MediaItem.ImageLocations.Add(result.Result)
                            ' The last-updated time and the confirmation only happen after a
                            ' successful import.
                            _MyriadDatabase.Media.WriteItemLastUpdatedAsync(_MediaItem.MediaId, Date.UtcNow, False)
                            MessageBox.Show(PlayoutStringResources.ImageHasBeenAddedFromClipboardText, GetApplicationTitle, MessageBoxButton.OK, MessageBoxImage.Information)
                        End If
                    End Using
                End Using
            End If
        Catch ex As Exception
            ' This catches errors from both reading the clipboard and importing the image.
            ReportError(PlayoutStringResources.ReadingImageFromClipboardErrorText, ex, False, False)
        End Try
    End Sub


#End Region

#Region " Custom Fields "

    ''' <summary>
    ''' Underlying field for <see cref="CustomFieldsDisplay"/>
    ''' </summary>
    Private WithEvents _CustomFieldsDisplay As TrulyObservableCollection(Of SmoothEditCustomFieldClass)
    Private Sub _CustomFieldsDisplay_CollectionChanged(sender As Object, e As Specialized.NotifyCollectionChangedEventArgs) Handles _CustomFieldsDisplay.CollectionChanged
        'When collection changes, update the mediaitem
        If _MediaItem IsNot Nothing AndAlso e.Action = Specialized.NotifyCollectionChangedAction.Replace Then
            'Add all new values to both display and underlying media item
            For Each newItem As SmoothEditCustomFieldClass In e.NewItems
                'Update item which in itself will update the record

                Dim strValue As String = ""
                ' A FieldValueType outside these four cases writes an empty string. Booleans are
                ' stored as "1" or "0".
                Select Case newItem.FieldType.FieldValueType
                    Case MediaFieldValueTypeEnum.Text
                        strValue = newItem.TextValue
                    Case MediaFieldValueTypeEnum.Integer
                        strValue = ToInvariantString(newItem.IntegerValue)
                    Case MediaFieldValueTypeEnum.Number
                        strValue = ToInvariantString(newItem.NumberValue)
                    Case MediaFieldValueTypeEnum.Boolean
                        strValue = CStr(If(newItem.BooleanValue, 1, 0))
                End Select


                ' Existing keys are overwritten and missing ones are added, keyed by
                ' FieldType.FieldType.
                If _MediaItem.CustomFields.ContainsKey(newItem.FieldType.FieldType) Then
                    _MediaItem.CustomFields(newItem.FieldType.FieldType) = strValue
                Else
                    _MediaItem.CustomFields.Add(newItem.FieldType.FieldType, strValue)
                End If


            Next newItem
        End If
    End Sub

    Private Sub _CustomFieldsDisplay_ItemPropertyChangedEvent(sender As Object, e As ComponentModel.PropertyChangedEventArgs) Handles _CustomFieldsDisplay.ItemPropertyChangedEvent
        ' A property change on any item marks the window edited, which is what CanSaveMediaItem
        ' needs to allow saving.
        IsEdited = True
    End Sub


    ''' <summary>
    ''' This collection contains display values for custom fields - it is 1:1 with <see cref="_MediaItem.CustomFields"/> You must update what is displayed in the underlying dictionary
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CustomFieldsDisplay As TrulyObservableCollection(Of SmoothEditCustomFieldClass)
        Get
            ' Returns Nothing until a database is set, even when the field already holds a
            ' collection.
            If _MyriadDatabase Is Nothing Then Return Nothing
            Return _CustomFieldsDisplay
        End Get
        Private Set(value As TrulyObservableCollection(Of SmoothEditCustomFieldClass))
            If _CustomFieldsDisplay Is Nothing OrElse Not _CustomFieldsDisplay.Equals(value) Then
                ' Because the field is declared WithEvents, assigning it moves both handlers onto
                ' the new collection and detaches them from the old one.
                _CustomFieldsDisplay = value
                NotifyPropertyChanged("CustomFieldsDisplay")
            End If
        End Set
    End Property

#End Region

End Class
