' Provides the editor window for one AI voice link attached to a log item. The user picks a voice,
' style and rate, builds or edits script sections, generates or rewrites the script, renders the
' audio, and then confirms with OK. LoadDetailsAsync must run first: under the _Loading flag it
' sets Log, LogItem and AiVoiceLink, reads the voice list, and only then builds VoiceLinkSections
' before a final content check. While editing, the script lives in the VoiceLinkSections
' collection, and it is copied into AiVoiceLink.Sections before each generation step and on OK.
' Edits and content checks move AiVoiceLink.Status between Autogenerate and ScriptOnly, and IsBusy
' gates the commands through their can-execute checks.
Imports System.Windows
Imports System.Collections.ObjectModel
Imports Prism.Commands
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI
Imports GaldeLio.Common6.Metrics
Imports GaldeLio.MyriadDatabaseCore6.AiVoiceLinks
Imports GaldeLio.MyriadDatabaseCore6.AiVoiceLinks.ElevenLabs
Imports GaldeLio.MyriadDatabaseCore6.UI.AiVoiceLinks.ElevenLabs

''' <summary>
''' Acts as its own binding source. Ordinary properties announce changes through
''' NotifyPropertyChanged, while AllVoicesByLocale is a dependency property.
''' </summary>
Public Class EditAiVoiceLinkWindow
    Implements System.ComponentModel.INotifyPropertyChanged

#Region " Member variables "
    ''' <summary>
    ''' The watcher is built around this window instance, and cancel, OK and the telemetry event are
    ''' all routed through it.
    ''' </summary>
    Private ReadOnly _WindowWatcher As WindowWatcher
    ''' <summary>
    ''' Set only by a GPT-driven script generation or an AI rewrite. Reset, the manual-script start
    ''' and any non-GPT generation clear it. It is reported as a telemetry tag on OK.
    ''' </summary>
    Private _VoiceLinkHasJustBeenGptGenerated As Boolean = False
    ''' <summary>
    ''' Set when a section's ScriptText changes. Cleared whenever the sections collection is
    ''' replaced and by reset or the manual-script start. It is reported as a telemetry tag on OK.
    ''' </summary>
    Private _VoiceLinkScriptEditedByUser As Boolean = False
#End Region
#Region " Property changed "
    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Callers pass string literals or NameOf, so the name must match the property exactly or bound
    ''' controls will not refresh.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
    End Sub
#End Region
#Region " Constructor "
    Public Sub New()
        ' The watcher is created before InitializeComponent, so it already exists before any
        ' XAML-wired handler can reach it.
        _WindowWatcher = New WindowWatcher(Me)
        InitializeComponent()
    End Sub

    Protected Overrides Sub OnSourceInitialized(e As EventArgs)
        ' The background colour manager is hooked only when the dark theme is active, and only at
        ' this point, once the window's native source exists.
        If TelerikMethods.Current.IsDarkTheme Then
            BackgroundColourManager.HookWindowForBackground(Me)
        End If
    End Sub

    Private Sub Me_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        SetFrameworkElementCulture(Me)
    End Sub
#End Region
#Region " Properties "
    Private _Log As MyriadLog
    Public Property Log() As MyriadLog
        Get
            Return _Log
        End Get
        Set(ByVal value As MyriadLog)
            ' Assigning an equal log does nothing. A different log reloads the live read scripts
            ' from its database, giving Nothing when there is no database, and may start the
            ' break-notes download.
            If _Log Is Nothing OrElse Not _Log.Equals(value) Then
                _Log = value

                LiveReadScripts = _Log?.MyriadDatabase?.ReadLiveReadScripts()
                ' The download starts only when the station's voice-link settings enable that
                ' provider and hold a non-empty API key. It is not awaited, so
                ' FuturiAudioAIBreaknotes is filled later, after this setter has returned.
                If _Log?.StationSettings?.AiVoiceLink?.UseFuturiAudioAI = True And _Log?.StationSettings?.AiVoiceLink?.FuturiAudioAIApiKey > "" Then
                    DownloadFuturiBreakNotesAsync()
                End If

                NotifyPropertyChanged("Log")
            End If
        End Set
    End Property

    Private _StationEnabler As MyriadDatabaseCore6.Stations.StationEnablerCodeInfo
    Public Property StationEnabler() As MyriadDatabaseCore6.Stations.StationEnablerCodeInfo
        Get
            Return _StationEnabler
        End Get
        Set(ByVal value As MyriadDatabaseCore6.Stations.StationEnablerCodeInfo)
            ' As with the other reference-typed properties here, a Nothing field always takes the
            ' assignment and notifies, even when the new value is also Nothing. Otherwise Equals
            ' decides whether anything changes.
            If _StationEnabler Is Nothing OrElse Not _StationEnabler.Equals(value) Then
                _StationEnabler = value
                NotifyPropertyChanged("StationEnabler")
            End If
        End Set
    End Property

    Private Function AllowMultipleVoiceSections() As Boolean
        ' A missing log, settings object or voice-link settings gives Nothing, which compares as
        ' not True and so returns False.
        Return Log?.StationSettings?.AiVoiceLink?.SupportsMultipleVoiceElements = True
    End Function

    Private _LogItem As LogItem
    Public Property LogItem() As LogItem
        Get
            Return _LogItem
        End Get
        Set(ByVal value As LogItem)
            If _LogItem Is Nothing OrElse Not _LogItem.Equals(value) Then
                _LogItem = value
                NotifyPropertyChanged("LogItem")
            End If
        End Set
    End Property

    Private _AiVoiceLink As AiVoiceLinkItem
    Public Property AiVoiceLink() As AiVoiceLinkItem
        Get
            Return _AiVoiceLink
        End Get
        Set(ByVal value As AiVoiceLinkItem)
            If _AiVoiceLink Is Nothing OrElse Not _AiVoiceLink.Equals(value) Then
                _AiVoiceLink = value
                NotifyPropertyChanged("AiVoiceLink")

                ' A new link changes what the commands can act on; for example, CanDeleteMediaItem
                ' reads its MediaId. Every delegate command therefore re-evaluates its can-execute
                ' state.
                RaiseAllDelegateCommandCanExecutes(Me)
            End If
        End Set
    End Property

    Private _ClockEditorMode As Boolean
    Public Property ClockEditorMode As Boolean
        Get
            Return _ClockEditorMode
        End Get
        Set(value As Boolean)
            ' Value-type comparison, so notification only fires on a real change.
            If Not _ClockEditorMode.Equals(value) Then
                _ClockEditorMode = value
                NotifyPropertyChanged("ClockEditorMode")
            End If
        End Set
    End Property

    Private _LiveReadScripts As List(Of MyriadDatabaseBase.LiveReadScriptInfo)
    Public Property LiveReadScripts As List(Of MyriadDatabaseBase.LiveReadScriptInfo)
        Get
            Return _LiveReadScripts
        End Get
        Set(value As List(Of MyriadDatabaseBase.LiveReadScriptInfo))
            If _LiveReadScripts Is Nothing OrElse Not _LiveReadScripts.Equals(value) Then
                _LiveReadScripts = value
                NotifyPropertyChanged("LiveReadScripts")
            End If
        End Set
    End Property

    Private _FuturiAudioAIBreaknotes As Dictionary(Of String, String)
    Public Property FuturiAudioAIBreaknotes As Dictionary(Of String, String)
        Get
            Return _FuturiAudioAIBreaknotes
        End Get
        Set(value As Dictionary(Of String, String))
            If _FuturiAudioAIBreaknotes Is Nothing OrElse Not _FuturiAudioAIBreaknotes.Equals(value) Then
                _FuturiAudioAIBreaknotes = value
                NotifyPropertyChanged("FuturiAudioAIBreaknotes")
            End If
        End Set
    End Property

    ''' <summary>
    ''' WithEvents binds the CollectionChanged and ItemPropertyChangedEvent handlers to whichever
    ''' collection the field currently holds. Assigning a new collection moves the handlers to it.
    ''' </summary>
    Private WithEvents _VoiceLinkSections As TrulyObservableCollection(Of AiVoiceLinkSection)
    Public Property VoiceLinkSections() As TrulyObservableCollection(Of AiVoiceLinkSection)
        Get
            Return _VoiceLinkSections
        End Get
        Set(ByVal value As TrulyObservableCollection(Of AiVoiceLinkSection))
            If _VoiceLinkSections Is Nothing OrElse Not _VoiceLinkSections.Equals(value) Then
                ' The outgoing collection is emptied before the field is replaced. After the swap,
                ' the tag check runs on the new contents.
                _VoiceLinkSections?.Clear()
                _VoiceLinkSections = value
                NotifyPropertyChanged("VoiceLinkSections")

                CheckVoiceLinkContents()
                ' A replaced collection counts as freshly loaded or generated, so earlier user
                ' edits no longer apply to it.
                _VoiceLinkScriptEditedByUser = False

                ' CanGenerateMedia depends on the script text, so the commands must re-evaluate
                ' once the sections change.
                RaiseAllDelegateCommandCanExecutes(Me)
            End If
        End Set
    End Property

    Private _ScriptContainsTags As Boolean
    Public Property ScriptContainsTags() As Boolean
        Get
            Return _ScriptContainsTags
        End Get
        Set(ByVal value As Boolean)
            If Not _ScriptContainsTags.Equals(value) Then
                _ScriptContainsTags = value
                NotifyPropertyChanged("ScriptContainsTags")
            End If
        End Set
    End Property

    Private Sub _VoiceLinkSections_CollectionChanged(sender As Object, e As Specialized.NotifyCollectionChangedEventArgs) Handles _VoiceLinkSections.CollectionChanged
        ' Any add, remove or reset of sections re-runs the tag check and refreshes the
        ' generate-media command.
        CheckVoiceLinkContents()
    End Sub

    Private Sub _VoiceLinkSections_ItemPropertyChangedEvent(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Handles _VoiceLinkSections.ItemPropertyChangedEvent
        ' Only script-text edits count. They first drop the link to ScriptOnly; the check that
        ' follows raises it back to Autogenerate if the text now holds tags. The script is then
        ' marked as edited by the user.
        If e.PropertyName = "ScriptText" Then
            AiVoiceLink.Status = AiVoiceLinkStatusEnum.ScriptOnly
            CheckVoiceLinkContents()
            _VoiceLinkScriptEditedByUser = True
        End If
    End Sub

    ''' <summary>
    ''' Whenever the contents of the XAML voice elements collection changes, we need to check a few things
    ''' </summary>
    Private Sub CheckVoiceLinkContents()
        ' While _Loading is True the whole tag check is skipped and ScriptContainsTags keeps its
        ' value, but the media command is still refreshed. containsTags starts False, so missing
        ' sections or an empty script clear ScriptContainsTags.
        Dim containsTags As Boolean
        If Not _Loading Then
            If VoiceLinkSections IsNot Nothing Then
                Dim script As String = GetScriptText(VoiceLinkSections)
                ' GetScriptText trims its result, so whitespace-only sections count as empty here
                ' and leave Status unchanged.
                If script > "" Then
                    ' The script counts as tagged if it has a '{' anywhere or contains the literal
                    ' [GPT] marker. For example, 'Up next {next_item}' sets Status to
                    ' Autogenerate, while 'Up next is a classic' does not.
                    containsTags = script.IndexOf("{", StringComparison.InvariantCultureIgnoreCase) >= 0 OrElse script.IndexOf("[GPT]", StringComparison.InvariantCultureIgnoreCase) >= 0
                    If containsTags Then
                        ' We can have two scripts:
                        '     The main script that will be read out (possibly with GPT code still) 
                        '     Possibly a clock script with No GPT code, with something like {next_item}
                        _AiVoiceLink.Status = AiVoiceLinkStatusEnum.Autogenerate
                    Else
                        ' Status is compared by enum order, so an untagged script can only promote
                        ' the link. A status ordered after ScriptOnly, such as a generated file,
                        ' is never lowered here.
                        If _AiVoiceLink.Status < AiVoiceLinkStatusEnum.ScriptOnly Then
                            _AiVoiceLink.Status = AiVoiceLinkStatusEnum.ScriptOnly
                        End If
                    End If
                End If
            End If

            Me.ScriptContainsTags = containsTags
        End If

        ' This sits outside the loading guard because CanGenerateMedia reads the script text and
        ' IsBusy, which can change even while loading.
        GenerateMediaCommand.RaiseCanExecuteChanged()
    End Sub
#End Region
#Region " Voice selection "
    ''' <summary>
    ''' A dependency property, so assigning the list in ReadVoiceConfigurationsAsync updates
    ''' bindings without PropertyChanged. It is Nothing until voices have been read.
    ''' </summary>
    Public Shared ReadOnly AllVoicesByLocaleProperty As DependencyProperty = DependencyProperty.Register(NameOf(AllVoicesByLocale), GetType(List(Of VoicesByLocale)), GetType(EditAiVoiceLinkWindow), New PropertyMetadata(Nothing))
    Public Property AllVoicesByLocale As List(Of VoicesByLocale)
        Get
            Return GetValue(AllVoicesByLocaleProperty)
        End Get
        Set(value As List(Of VoicesByLocale))
            SetValue(AllVoicesByLocaleProperty, value)
        End Set
    End Property

    Private Sub DisplaySelectedVoiceInfo()
        ' Nothing happens until both the voice list and the link are set, which LoadDetailsAsync
        ' ensures by reading voices before calling this.
        If AllVoicesByLocale IsNot Nothing AndAlso AiVoiceLink IsNot Nothing Then
            ' Reference and style are captured before any selection setter runs. The
            ' SelectedVoiceLocale and SelectedVoice setters write back into Params and would
            ' otherwise overwrite the stored values. A missing value is treated as an empty
            ' string.
            Dim voiceReference As String = If(AiVoiceLink.Params.VoiceReference, "")
            Dim voiceStyle As String = If(AiVoiceLink.Params.VoiceStyle, "")

            For Each locale In AllVoicesByLocale
                For Each voice In locale.Voices
                    ' Matching ignores case and scans locales and voices in list order, so the
                    ' first matching reference wins.
                    If voice.Reference.Equals(voiceReference, StringComparison.InvariantCultureIgnoreCase) Then
                        ' The order matters. Setting the locale makes its setter select that
                        ' locale's first voice, and the next line replaces it with the matched
                        ' voice. The captured style is applied last, so it overrides the style
                        ' that SelectedVoice's setter picked.
                        SelectedVoiceLocale = locale
                        SelectedVoice = voice
                        SelectedVoiceStyle = voiceStyle
                        Exit For
                    End If
                Next
                ' Leaves the outer loop once a voice is selected. If nothing matched,
                ' SelectedVoice keeps whatever it held before.
                If SelectedVoice IsNot Nothing Then
                    Exit For
                End If
            Next
        End If
    End Sub

    Private _SelectedLocale As VoicesByLocale
    Public Property SelectedLocale As VoicesByLocale
        Get
            Return _SelectedLocale
        End Get
        Set(value As VoicesByLocale)
            If _SelectedLocale Is Nothing OrElse Not _SelectedLocale.Equals(value) Then
                _SelectedLocale = value
                NotifyPropertyChanged("SelectedLocale")
            End If
        End Set
    End Property

    Private _SelectedVoiceLocale As VoicesByLocale
    Public Property SelectedVoiceLocale As VoicesByLocale
        Get
            Return _SelectedVoiceLocale
        End Get
        Set(value As VoicesByLocale)
            If _SelectedVoiceLocale Is Nothing OrElse Not _SelectedVoiceLocale.Equals(value) Then
                _SelectedVoiceLocale = value
                ' Choosing a locale selects its first voice, or Nothing if the locale has no
                ' voices, and that setter then updates the link's reference and style. Setting the
                ' locale to Nothing leaves the current voice in place.
                If _SelectedVoiceLocale IsNot Nothing Then
                    SelectedVoice = _SelectedVoiceLocale?.Voices?.FirstOrDefault
                End If
                NotifyPropertyChanged("SelectedVoiceLocale")
            End If
        End Set
    End Property

    Private _SelectedVoice As FullVoiceInformation
    Public Property SelectedVoice As FullVoiceInformation
        Get
            Return _SelectedVoice
        End Get
        Set(value As FullVoiceInformation)
            If _SelectedVoice Is Nothing OrElse Not _SelectedVoice.Equals(value) Then
                _SelectedVoice = value

                ' Writes the chosen voice back to the link; a Nothing voice stores an empty
                ' reference.
                If AiVoiceLink?.Params IsNot Nothing Then
                    AiVoiceLink.Params.VoiceReference = If(_SelectedVoice?.Reference, "")
                End If

                If _SelectedVoice IsNot Nothing And AiVoiceLink.Params IsNot Nothing Then
                    ' If the voice is changing to a voice that doesn't have the style chosen, change the style
                    Dim newStyle As String = AiVoiceLink.Params.VoiceStyle
                    ' The current style is kept only if the new voice offers it. For example,
                    ' style 'cheerful' with a voice offering only 'calm' and 'sad' is cleared here
                    ' and then becomes 'calm' below.
                    If (newStyle > "") AndAlso (Not _SelectedVoice.Styles.Contains(newStyle)) Then
                        newStyle = ""
                    End If
                    If String.IsNullOrWhiteSpace(newStyle) Then
                        ' Falls back to the voice's first style, or Nothing when it lists none,
                        ' and the SelectedVoiceStyle setter stores that in Params.
                        newStyle = _SelectedVoice?.Styles?.FirstOrDefault
                    End If
                    SelectedVoiceStyle = newStyle
                End If

                NotifyPropertyChanged("SelectedVoice")
            End If
        End Set
    End Property

    Private _SelectedVoiceStyle As String
    Public Property SelectedVoiceStyle As String
        Get
            Return _SelectedVoiceStyle
        End Get
        Set(value As String)
            If _SelectedVoiceStyle Is Nothing OrElse Not _SelectedVoiceStyle.Equals(value) Then
                _SelectedVoiceStyle = value
                ' The style is mirrored into Params.VoiceStyle, so the link always holds what the
                ' window shows.
                If AiVoiceLink.Params IsNot Nothing Then
                    AiVoiceLink.Params.VoiceStyle = _SelectedVoiceStyle
                End If
                NotifyPropertyChanged("SelectedVoiceStyle")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Says whether Params carries its own rate, as opposed to the station's saved rate.
    ''' </summary>
    Private _HasCustomVoiceRate As Boolean
    ''' <summary>
    ''' Holds either the custom rate or the station rate. It starts at 5 until SetVoiceRate or the
    ''' user changes it.
    ''' </summary>
    Private _VoiceRate As Double = 5
    ''' <summary>
    ''' A Nothing rate means there is no override, so the rate falls back to the station's
    ''' VoiceRate. For example, SetVoiceRate(Nothing) with a station rate of 3 gives VoiceRate 3 and
    ''' HasCustomVoiceRate False. With no settings the current rate is kept. Unlike the property
    ''' setters, this method never writes Params.
    ''' </summary>
    Friend Sub SetVoiceRate(rate As Double?)
        _HasCustomVoiceRate = rate IsNot Nothing
        If _HasCustomVoiceRate Then
            _VoiceRate = rate.Value
        ElseIf Log?.StationSettings?.AiVoiceLink IsNot Nothing Then
            ' The params don't currently have a voice rate, so get it from the settings
            _VoiceRate = Log.StationSettings.AiVoiceLink.VoiceRate
        End If

        NotifyPropertyChanged(NameOf(VoiceRate))
        NotifyPropertyChanged(NameOf(HasCustomVoiceRate))
    End Sub

    ''' <summary>
    ''' Sets the rate in the Params class, but the settings class has the last saved rate from when the item was last gnerated
    ''' </summary>
    Private Sub UpdateParamsRate()
        ' Params holds a rate only while the custom flag is set. Clearing the flag writes Nothing,
        ' leaving the rate to the settings, as in SetVoiceRate.
        If _HasCustomVoiceRate Then
            AiVoiceLink.Params.VoiceRate = VoiceRate
        Else
            AiVoiceLink.Params.VoiceRate = Nothing
        End If
    End Sub

    Public Property HasCustomVoiceRate As Boolean
        Get
            Return _HasCustomVoiceRate
        End Get
        Set(value As Boolean)
            If Not _HasCustomVoiceRate.Equals(value) Then
                _HasCustomVoiceRate = value
                ' Turning the flag on or off immediately pushes the current rate into Params or
                ' removes it.
                UpdateParamsRate()
                NotifyPropertyChanged(NameOf(HasCustomVoiceRate))
            End If
        End Set
    End Property

    Public Property VoiceRate As Double
        Get
            Return _VoiceRate
        End Get
        Set(value As Double)
            If Not _VoiceRate.Equals(value) Then
                _VoiceRate = value
                ' The new rate reaches Params only while HasCustomVoiceRate is True; otherwise it
                ' is display-only.
                UpdateParamsRate()
                NotifyPropertyChanged("VoiceRate")
            End If
        End Set
    End Property
#End Region
#Region " Command handlers "
    ''' <summary>
    ''' True while LoadDetailsAsync assigns the window's properties, so CheckVoiceLinkContents does
    ''' not alter Status or ScriptContainsTags from those initial assignments.
    ''' </summary>
    Private _Loading As Boolean = False

    Private Async Sub PopulateScriptByUserAsync()
        ' Populating keeps the existing script and only fills in keywords, and never uses GPT. In
        ' clock mode, however, GenerateScriptAsync clears the sections regardless.
        Await GenerateScriptAsync(True, False)
    End Sub

    Private Async Sub GenerateScriptByUserAsync()
        ' GPT is used only when the link is not on a manual script and GPT scripting is enabled.
        ' The Boolean result is discarded because the command target is a Sub.
        Await GenerateScriptAsync(False, AiVoiceLink.Params.UseManualScript = False AndAlso AiVoiceLink.Params.UseGptScript)
    End Sub

    Private _OkCommand As New DelegateCommand(AddressOf ProcessOkAsync, AddressOf CanProcessOk)
    Public ReadOnly Property OkCommand As DelegateCommand
        Get
            Return _OkCommand
        End Get
    End Property

    Private Function CanProcessOk() As Boolean
        ' OK is blocked while any generation or save is running.
        Return Not IsBusy
    End Function

    Private Function GetScriptText(sections As IEnumerable(Of AiVoiceLinkSection)) As String
        ' Missing sections give an empty string rather than an error.
        If sections Is Nothing Then
            Return ""
        End If

        ' Joins the sections with CRLF and trims only the ends of the whole result. For example, '
        ' Hi' and 'there ' give 'Hi', CRLF, 'there'.
        Return String.Join(vbCrLf, sections.Select(Function(item) item.ScriptText)).Trim
    End Function

    Private Sub CancelButton_Click(sender As Object, e As RoutedEventArgs) Handles CancelButton.Click
        _WindowWatcher.UserClickedCancel()
    End Sub

    Private _IsBusy As Boolean
    Public Property IsBusy As Boolean
        Get
            Return _IsBusy
        End Get
        Set(value As Boolean)
            If Not _IsBusy.Equals(value) Then
                _IsBusy = value
                NotifyPropertyChanged("IsBusy")
                ' Most can-execute checks read IsBusy, so every delegate command is re-raised on
                ' each change.
                RaiseAllDelegateCommandCanExecutes(Me)
            End If
        End Set
    End Property
#Region " Copy Default GPT keywords "
    Private Sub CopyDefaultGptKeywordsButtons_Click(sender As Object, e As RoutedEventArgs) Handles CopyDefaultGptKeywordsButtons.Click
        If AiVoiceLink?.Params IsNot Nothing Then
            ' Overwrites the link's style keywords with the station defaults. With no settings,
            ' the keywords become Nothing.
            AiVoiceLink.Params.StyleKeywords = Log?.StationSettings?.AiVoiceLink?.DefaultStyleKeywords
        End If
    End Sub
#End Region
#Region " Reset "
    Private _ResetToAutoGeneratedScriptCommand As New DelegateCommand(AddressOf ResetToAutoGeneratedScript, AddressOf CanResetToAutoGeneratedScript)
    Public ReadOnly Property ResetToAutoGeneratedScriptCommand As DelegateCommand
        Get
            Return _ResetToAutoGeneratedScriptCommand
        End Get
    End Property

    Private Function CanResetToAutoGeneratedScript() As Boolean
        ' Reset is always available, even while busy.
        Return True
    End Function

    Private Sub ResetToAutoGeneratedScript()
        ' An empty script resets without asking. Otherwise any answer except No proceeds. The link
        ' returns to Autogenerate with no sections and the manual script turned off.
        If GetScriptText(VoiceLinkSections) <= "" OrElse MessageBox.Show(My.Resources.VoiceResources.AreYouSureYouWantToResetAIVoiceLinkToAutogeneratedLoseCurrentScriptQuestion, GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) <> MessageBoxResult.No Then
            AiVoiceLink.Status = AiVoiceLinkStatusEnum.Autogenerate
            VoiceLinkSections.Clear()
            AiVoiceLink.Params.UseManualScript = False
            _VoiceLinkHasJustBeenGptGenerated = False
            _VoiceLinkScriptEditedByUser = False
        End If
    End Sub
#End Region
#Region " Generate manually "
    Private _GenerateManualScriptCommand As New DelegateCommand(AddressOf GenerateManualScript, AddressOf CanGenerateManualScript)
    Public ReadOnly Property GenerateManualScriptCommand As DelegateCommand
        Get
            Return _GenerateManualScriptCommand
        End Get
    End Property

    Private Function CanGenerateManualScript() As Boolean
        Return Not IsBusy
    End Function

    Private Sub GenerateManualScript()
        ' Switches to a manual script without touching any existing text, and guarantees at least
        ' one section to type into.
        AiVoiceLink.Params.UseManualScript = True
        If VoiceLinkSections Is Nothing Then
            ' Assigned through the property so the collection events are hooked and the content
            ' check runs.
            VoiceLinkSections = New TrulyObservableCollection(Of AiVoiceLinkSection)
        End If
        If VoiceLinkSections.Count = 0 Then
            VoiceLinkSections.Add(New AiVoiceLinkSection)
        End If
        _VoiceLinkHasJustBeenGptGenerated = False
        _VoiceLinkScriptEditedByUser = False
    End Sub
#End Region
#Region " Generate Script "
    Private _GenerateScriptCommand As New DelegateCommand(AddressOf GenerateScriptByUserAsync, AddressOf CanGenerateScript)
    Public ReadOnly Property GenerateScriptCommand As DelegateCommand
        Get
            Return _GenerateScriptCommand
        End Get
    End Property

    Private Function CanGenerateScript() As Boolean
        ' Shared by the Generate Script and Populate Script commands, so both are blocked while
        ' busy.
        Return Not IsBusy
    End Function

    Private _PopulateScriptCommand As New DelegateCommand(AddressOf PopulateScriptByUserAsync, AddressOf CanGenerateScript)
    Public ReadOnly Property PopulateScriptCommand As DelegateCommand
        Get
            Return _PopulateScriptCommand
        End Get
    End Property

    Private Function CanGenerateGptScript() As Boolean
        Return Not IsBusy
    End Function

    ''' <summary>
    ''' Shows a modeless progress window, owned by and centred over this window, for the duration of
    ''' the generation. The inner overload catches exceptions from its own steps, so control returns
    ''' here to close the window.
    ''' </summary>
    Private Async Function GenerateScriptAsync(forcePopulateScript As Boolean, useGpt As Boolean) As Task(Of Boolean)
        Dim progress As New ProgressClass(My.Resources.VoiceResources.GeneratingVoiceLinkScriptText, False) With {.MultiLine = True}
        Dim progressWindow As New ProgressBarWindow(progress)
        progressWindow.Owner = Me
        CenterOverElement(progressWindow, Me)
        progressWindow.Show()

        Dim result As Boolean = Await GenerateScriptAsync(forcePopulateScript, useGpt, progress)
        progressWindow.Close()
        Return result
    End Function

    ''' <summary>
    ''' Returns False if no log or log item is loaded, on Cancel, on a reported failure, or after an
    ''' exception; in the last case the catch falls through to the default False. It returns True
    ''' otherwise, even when the result was not a success.
    ''' </summary>
    Private Async Function GenerateScriptAsync(forcePopulateScript As Boolean, useGpt As Boolean, progress As ProgressClass) As Task(Of Boolean)
        Using busyCursor As New WaitCursor
            If Log Is Nothing OrElse LogItem Is Nothing Then
                Return False
            End If

            Try
                IsBusy = True

                Dim logList As List(Of LogItem) = Nothing
                If LogItem.SequenceBase > 0 Then
                    ' For items placed in the log (positive SequenceBase), the items from one hour
                    ' before to one hour after the item's time are read as context. For example,
                    ' an item at 14:00 UTC reads the 13:00 to 15:00 range. Otherwise logList stays
                    ' Nothing.
                    logList = Await Log.ReadDisplayItemsForHoursAsync(LogItemSequence.GetSequenceBaseFromUtcDateTime(LogItem.SequenceBaseDateTimeUtc.AddHours(-1)), LogItemSequence.GetSequenceBaseFromUtcDateTime(LogItem.SequenceBaseDateTimeUtc.AddHours(1)), False, Nothing, Nothing, True)
                End If

                Dim useExistingScriptAndJustUpdateKeywords As Boolean = False

                ' The link takes a snapshot of the visible sections first, so the generator starts
                ' from the user's current text.
                AiVoiceLink.Sections = VoiceLinkSections.ToList

                ' Branch order decides the outcome. GPT always starts from empty sections. Clock
                ' mode clears only the visible collection, leaving the snapshot in
                ' AiVoiceLink.Sections. Populate keeps the script. Otherwise, a script containing
                ' '{' leads to the prompt below.
                If useGpt Then
                    ' Force a fresh regeneration
                    VoiceLinkSections.Clear()
                    ' Both lists must be cleared because ToList made a separate list; clearing
                    ' only the visible collection would leave the snapshot for the generator.
                    AiVoiceLink.Sections.Clear()
                ElseIf ClockEditorMode Then
                    VoiceLinkSections.Clear()
                ElseIf forcePopulateScript Then
                    useExistingScriptAndJustUpdateKeywords = True
                ElseIf GetScriptText(VoiceLinkSections).IndexOf("{", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
                    ' Yes keeps the script and fills in its placeholders, No regenerates from
                    ' scratch, and Cancel aborts with False.
                    Select Case MessageBox.Show(My.Resources.VoiceResources.DoYouWantToUseTheExistingScriptAndJustFillInTheInformationQuestion, GetApplicationTitle(), MessageBoxButton.YesNoCancel, MessageBoxImage.Question, MessageBoxResult.Yes)
                        Case MessageBoxResult.Cancel
                            ' IsBusy is cleared explicitly before each early return from the Try.
                            IsBusy = False
                            Return False
                        Case MessageBoxResult.Yes
                            useExistingScriptAndJustUpdateKeywords = True
                        Case MessageBoxResult.No
                            useExistingScriptAndJustUpdateKeywords = False
                            ' Force a fresh regeneration
                            VoiceLinkSections.Clear()
                            AiVoiceLink.Sections.Clear()
                    End Select
                End If

                ' The fifth argument is True except in clock mode, and the reason value tells the
                ' generator whether this is a clock template or a user click.
                Dim result As BooleanResult = Await Log.GenerateAiVoiceLinkScriptAsync(LogItem, AiVoiceLink, logList, useExistingScriptAndJustUpdateKeywords, Not _ClockEditorMode, useGpt, If(_ClockEditorMode, MyriadLog.GenerateAiVoiceLinkScriptReason.GenerateVoiceLinkForClock, MyriadLog.GenerateAiVoiceLinkScriptReason.UserJustClickedGenerateScript), progress)
                If result?.FailOrExceptionMessage > "" Then
                    busyCursor.DisableCursorOverride = True ' We are showing the messagebox here before we close the cursor down
                    MessageBox.Show(String.Format("{0}", result?.FailOrExceptionMessage), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
                    IsBusy = False
                    Return False
                End If

                ' On success the generated sections become the visible collection and the link
                ' switches to a manual script, so later edits are treated as the user's own text.
                ' The setter clears the edit flag, and the GPT flag records whether GPT wrote this
                ' text.
                If IsSuccess(result) Then
                    AiVoiceLink.Params.UseManualScript = True
                    VoiceLinkSections = New TrulyObservableCollection(Of AiVoiceLinkSection)(AiVoiceLink.Sections)
                    _VoiceLinkHasJustBeenGptGenerated = useGpt
                    _VoiceLinkScriptEditedByUser = False
                End If
                ' Runs after any swap so Status and ScriptContainsTags reflect the generated text.
                ' Placeholders left unresolved keep the link on Autogenerate.
                CheckVoiceLinkContents()
                IsBusy = False

                Return True
            Catch ex As Exception
                IsBusy = False
                ReportError("", ex)
            End Try
        End Using
    End Function
#End Region
#Region " Rewrite with Ai GPT "
    Private _RewriteWithAiGPTScriptCommand As New DelegateCommand(AddressOf RewriteWithAiGptScriptAsync, AddressOf CanGenerateGptScript)
    Public ReadOnly Property RewriteWithAiGptScriptCommand As DelegateCommand
        Get
            Return _RewriteWithAiGPTScriptCommand
        End Get
    End Property

    Private Async Sub RewriteWithAiGptScriptAsync()
        ' A link still on Autogenerate must first be populated without GPT before it can be
        ' rewritten; declining stops here.
        CheckVoiceLinkContents()
        If AiVoiceLink.Status = AiVoiceLinkStatusEnum.Autogenerate Then
            If MessageBox.Show(My.Resources.VoiceResources.ScriptNeedsToBeFullyGeneratedBeforeItCanBeRewrittenDoThisNowQuestion, GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.Yes) <> MessageBoxResult.Yes Then
                Return
            End If
            ' The Boolean result is ignored. The emptiness check below stops the rewrite when
            ' population left no text.
            Await GenerateScriptAsync(True, False)
        End If

        Dim settings As StationSettings.AiVoiceLinkSettingsClass = _Log.StationSettings.AiVoiceLink
        Dim script As String = GetScriptText(VoiceLinkSections)
        If String.IsNullOrWhiteSpace(script) Then
            MessageBox.Show(My.Resources.VoiceResources.MustEnterAScriptBeforeItCanBeReWrittenUsingAIText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Return
        End If
        ' Scripts that contain this site name are refused before anything is sent, and the user is
        ' told to remove the quote first.
        If script.IndexOf("songfacts.com", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            MessageBox.Show(My.Resources.VoiceResources.InfoFromSongfactsCannotBeRewrittenByAIRemoveTheQuoteAndThenAddItBackInText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Return
        End If

        Using busyCursor As New WaitCursor
            IsBusy = True
            Try
                For Each prefix As String In MyriadLog.NextItemPrefixes
                    ' Each next-item prefix is replaced case-insensitively, in every occurrence,
                    ' with a plain-English lead-in. An instruction line is then appended. For
                    ' example, a script 'Great song' with no prefixes is sent as 'Great song',
                    ' CRLF, and the instruction.
                    script = If(Replace(script, prefix, "The information about the next song is ", 1, -1, CompareMethod.Text), "")
                Next
                script &= vbCrLf & "Create a script using the above information that will be used between songs."

                Dim cancellationSource As New System.Threading.CancellationTokenSource
                Dim response As String = Await _Log.GetOpenAiChatResponseAsync(settings, script, "", True, Nothing, cancellationSource.Token)

                ' The snapshot is taken only after a response arrives, so a failed request leaves
                ' both the script and any earlier undo snapshot untouched.
                _PreRewriteSections = VoiceLinkSections.ToList
                IsUndoRewriteAvailable = True
                VoiceLinkSections.Clear()
                ' The reply replaces all sections with a single section, even when several were in
                ' use.
                VoiceLinkSections.Add(New AiVoiceLinkSection(response))
                ' Status is set after the add, so it overrides whatever the tag check chose from
                ' the reply's text.
                AiVoiceLink.Status = AiVoiceLinkStatusEnum.ScriptOnly
                _VoiceLinkHasJustBeenGptGenerated = True
                _VoiceLinkScriptEditedByUser = False
            Catch ex As Exception
                busyCursor.DisableCursorOverride = True
                ReportError(My.Resources.VoiceResources.SendingTheRequestToTheAIServiceToReWriteTheScriptText, ex, False)
            Finally
                ' Runs on success and on failure, so the commands are re-enabled either way.
                IsBusy = False
            End Try
        End Using
    End Sub

    Private _UndoRewriteWithAiGptScriptCommand As New DelegateCommand(AddressOf UndoRewriteWithAiGptScript)
    Public ReadOnly Property UndoRewriteWithAiGptScriptCommand As DelegateCommand
        Get
            Return _UndoRewriteWithAiGptScriptCommand
        End Get
    End Property

    ''' <summary>
    ''' The sections as they stood before the most recent rewrite, or Nothing when no undo is
    ''' pending.
    ''' </summary>
    Private _PreRewriteSections As List(Of AiVoiceLinkSection)

    Private Sub UndoRewriteWithAiGptScript()
        ' The command has no can-execute check, so it does nothing when no snapshot is held.
        ' Restoring drops the snapshot, allowing one undo per rewrite.
        If _PreRewriteSections IsNot Nothing Then
            ' The restored list goes into both the visible collection and the link. The collection
            ' setter also clears the user-edit flag.
            VoiceLinkSections = New TrulyObservableCollection(Of AiVoiceLinkSection)(_PreRewriteSections)
            AiVoiceLink.Sections = _PreRewriteSections
            AiVoiceLink.Status = AiVoiceLinkStatusEnum.ScriptOnly
            _PreRewriteSections = Nothing
            IsUndoRewriteAvailable = False
        End If
    End Sub

    Private _IsUndoRewriteAvailable As Boolean
    Public Property IsUndoRewriteAvailable As Boolean
        Get
            Return _IsUndoRewriteAvailable
        End Get
        Set(value As Boolean)
            If Not _IsUndoRewriteAvailable.Equals(value) Then
                _IsUndoRewriteAvailable = value
                NotifyPropertyChanged("IsUndoRewriteAvailable")
            End If
        End Set
    End Property
#End Region
#Region " Generate Media "
    Private _MediaItem As MyriadMediaEngineCore6.MediaItem
    Public Property MediaItem() As MyriadMediaEngineCore6.MediaItem
        Get
            Return _MediaItem
        End Get
        Set(ByVal value As MyriadMediaEngineCore6.MediaItem)
            If _MediaItem Is Nothing OrElse Not _MediaItem.Equals(value) Then
                _MediaItem = value
                NotifyPropertyChanged("MediaItem")
                ' MediaItemSummary is derived from this value, so its binding must refresh as
                ' well.
                NotifyPropertyChanged("MediaItemSummary")
            End If
        End Set
    End Property
    Public ReadOnly Property MediaItemSummary() As String
        Get
            If _MediaItem Is Nothing Then
                Return ""
            Else
                ' Formats the media id in invariant form, with the length trimmed to minutes and
                ' seconds, through a resource format string.
                Return String.Format(My.Resources.MediaResources.MediaIDValueParenthesesValueText, ModGeneral.ToInvariantString(_MediaItem.MediaId), TrimmedTime(_MediaItem.MediaLength.Length, TrimTimeParts.MinutesAndSeconds))
            End If
        End Get
    End Property

    Private _GenerateMediaCommand As New DelegateCommand(AddressOf GenerateMediaByUserAsync, AddressOf CanGenerateMedia)
    Public ReadOnly Property GenerateMediaCommand As DelegateCommand
        Get
            Return _GenerateMediaCommand
        End Get
    End Property

    Private Function CanGenerateMedia() As Boolean
        ' Media can be generated only when not busy and the joined script contains non-whitespace
        ' text.
        Return Not IsBusy AndAlso Not String.IsNullOrWhiteSpace(GetScriptText(VoiceLinkSections))
    End Function

    Private Async Sub GenerateMediaByUserAsync()
        Await GenerateMediaAsync()
    End Sub

    ''' <summary>
    ''' Wraps the generation in a modeless progress window centred over this one, and closes it once
    ''' the awaited work returns.
    ''' </summary>
    Private Async Function GenerateMediaAsync() As Task(Of Boolean)
        Dim progress As New ProgressClass(My.Resources.VoiceResources.GeneratingVoiceLinkText, False) With {.MultiLine = True}
        Dim progressWindow As New ProgressBarWindow(progress)
        progressWindow.Owner = Me
        CenterOverElement(progressWindow, Me)
        progressWindow.Show()

        Dim mediaGenerated = Await GenerateMediaAsync(progress)
        progressWindow.Close()
        Return mediaGenerated
    End Function

    Private Async Function GenerateMediaAsync(progress As ProgressClass) As Task(Of Boolean)
        CheckVoiceLinkContents()

        ' If the script still has placeholders, the user may have it fully populated first, using
        ' GPT under the same rule as the Generate Script command. A failed population stops here;
        ' declining carries on with the script as it is.
        If AiVoiceLink.Status = AiVoiceLinkStatusEnum.Autogenerate AndAlso
             TopMostMessageBox.Show(My.Resources.VoiceResources.DoYouWantTheScriptToBeFullyGeneratedBeforeTheAudioIsCreatedQuestion, GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.Yes) = MessageBoxResult.Yes Then

            If Not Await GenerateScriptAsync(True, AiVoiceLink.Params.UseManualScript = False AndAlso AiVoiceLink.Params.UseGptScript, progress) Then
                Return False
            End If
        End If

        ' Set only after the optional script step, because that step sets and clears IsBusy
        ' itself.
        IsBusy = True

        ' The link receives the current sections so the audio matches what the user sees.
        AiVoiceLink.Sections = VoiceLinkSections.ToList

        Dim mediaGenerated = False
        Using busyCursor As New WaitCursor
            Dim voiceLinkResultObject As ObjectResult(Of MyriadMediaEngineCore6.MediaItem)

            Dim hadPeakFile As Boolean = SimpleMediaPlayerView.WaveFormControl.HasPeakFile
            Await SimpleMediaPlayerView.SetMediaItemAsync(Nothing)

            voiceLinkResultObject = Await Log.GenerateAiVoiceLinkMediaAsync(LogItem, AiVoiceLink, progress)

            ' A missing result or any failure message shows a warning and ends with False and
            ' IsBusy cleared.
            If voiceLinkResultObject Is Nothing OrElse voiceLinkResultObject?.FailOrExceptionMessage > "" Then
                busyCursor.DisableCursorOverride = True
                MessageBox.Show(String.Format("{0}", voiceLinkResultObject?.FailOrExceptionMessage), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
                IsBusy = False
                Return False
            Else
                ' The visible sections are rebuilt from the link's sections as they stand after
                ' generation, which also resets the user-edit flag.
                VoiceLinkSections = New TrulyObservableCollection(Of AiVoiceLinkSection)(AiVoiceLink.Sections)
                Dim newMediaItem As MyriadMediaEngineCore6.MediaItem = voiceLinkResultObject.Result
                If newMediaItem IsNot Nothing Then
                    ' The log item takes the new media id and item and is flagged as needing a
                    ' save.
                    LogItem.MediaId = newMediaItem.MediaId
                    LogItem.MediaItem = newMediaItem
                    LogItem.SaveNeeded = True

                    MediaItem = newMediaItem
                    mediaGenerated = True

                    Await SimpleMediaPlayerView.SetMediaItemAsync(LogItem.MediaItem)

                    ' We have just generated a new voicelink, so we guess that the peak file is missing, although it may not physically exist
                    ' Force the scan
                    Dim peakFilesEnabled? As Boolean = Log?.MyriadDatabase?.DatabaseSettings?.Media?.PeakFilesEnabled
                    ' peakFilesEnabled is a nullable Boolean, and when the settings chain is
                    ' missing it is Nothing, which If treats as False, so no scan runs.
                    If peakFilesEnabled Then
                        ' A scan is requested only when the player reports no peak file for the
                        ' newly loaded item.
                        If Not SimpleMediaPlayerView.WaveFormControl.HasPeakFile Then
                            SimpleMediaPlayerView.ScanMissingPeakFilesCommand.Execute()
                        End If
                    End If
                End If

            End If
        End Using

        IsBusy = False
        ' Also False when generation succeeded but returned no media item.
        Return mediaGenerated
    End Function
#End Region
#Region " Delete Media "
    Private _DeleteMediaItemCommand As New DelegateCommand(AddressOf DeleteMediaItem, AddressOf CanDeleteMediaItem)
    Public ReadOnly Property DeleteMediaItemCommand As DelegateCommand
        Get
            Return _DeleteMediaItemCommand
        End Get
    End Property

    Private Function CanDeleteMediaItem() As Boolean
        ' Deletion needs an idle window, a loaded link and a positive media id.
        If IsBusy Then
            Return False
        End If
        If AiVoiceLink Is Nothing Then
            Return False
        End If

        Return AiVoiceLink.MediaId > 0
    End Function

    Private Async Sub DeleteMediaItem()
        ' No is the default answer, so dismissing the prompt keeps the media.
        If MessageBox.Show(My.Resources.DatabaseResources.AreYouSureYouWantToDeleteTheMediaItemForThisVoiceLinkQuestion, GetApplicationTitle(), MessageBoxButton.YesNo, MessageBoxImage.Question, MessageBoxResult.No) = MessageBoxResult.No Then
            Return
        End If

        Dim result As BooleanResult = Await _Log.MyriadDatabase.Media.DeleteItemAsync(AiVoiceLink.MediaId, Nothing, New MyriadDatabaseCore6.Media.DeleteItemParams(MyriadMedia.WriteMediaItemFlags.None))
        If result?.FailOrExceptionMessage > "" Then
            MessageBox.Show(String.Format("{0}", result?.FailOrExceptionMessage), GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
        Else
            ' On success the window and link lose the media reference, and the content check runs
            ' before the status is lowered. The player is cleared last.
            MediaItem = Nothing
            AiVoiceLink.MediaId = 0
            CheckVoiceLinkContents()
            ' Any status above zero drops to ScriptOnly because no audio remains.
            If AiVoiceLink.Status > 0 Then
                AiVoiceLink.Status = AiVoiceLinkStatusEnum.ScriptOnly
            End If

            Await SimpleMediaPlayerView.SetMediaItemAsync(Nothing)
        End If
    End Sub
#End Region
#Region " Script - add section / templates "
    Private Sub AddVoiceLinkSectionButton_Click(sender As Object, e As RoutedEventArgs) Handles AddVoiceLinkSectionButton.Click
        ' Adding fires the collection handler, which re-runs the tag check.
        Dim voiceLinkSection As AiVoiceLinkSection = New AiVoiceLinkSection With {
            .ScriptText = ""
        }
        VoiceLinkSections.Add(voiceLinkSection)
    End Sub

    Private Sub AddStartNextItemSectionButton_Click(sender As Object, e As RoutedEventArgs) Handles AddStartNextItemSectionButton.Click
        ' A voice link may hold at most one StartNextItem section.
        If VoiceLinkSections.Any(Function(section) section.SectionType = AiVoiceLinkSection.SectionTypeEnum.StartNextItem) Then
            MessageBox.Show(My.Resources.VoiceResources.ThereIsAlreadyAStartNextItemInThisVoiceLinkText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Exclamation)
            Return
        End If

        Dim voiceLinkSection As AiVoiceLinkSection = New AiVoiceLinkSection With {
            .SectionType = AiVoiceLinkSection.SectionTypeEnum.StartNextItem
        }
        VoiceLinkSections.Add(voiceLinkSection)
    End Sub

    Private Sub EditAiVoiceLinkSectionView_OnRemoveElementClicked(sender As Object, e As RoutedEventArgs)
        ' The remove event bubbles up from a section view, and the view is found by walking up
        ' from the original source.
        Dim view As EditAiVoiceLinkSectionView = HelperWpf.FindParent(Of EditAiVoiceLinkSectionView)(e.OriginalSource)

        If view IsNot Nothing Then
            ' Removal happens only when multiple voice elements are supported, so a link limited
            ' to one section keeps it. A link with a generated file is still dropped to
            ' ScriptOnly.
            If Log?.StationSettings?.AiVoiceLink?.SupportsMultipleVoiceElements = True Then
                VoiceLinkSections?.Remove(view.VoiceLinkSection)
            End If
            If AiVoiceLink.Status >= AiVoiceLinkStatusEnum.FileGeneratedValidated Then
                AiVoiceLink.Status = AiVoiceLinkStatusEnum.ScriptOnly ' We've just changed the script it no longer matches the file
            End If
        End If
    End Sub

    Private _AddTemplateCommand As New DelegateCommand(Of AiVoiceLinkTemplateInformation)(AddressOf AddTemplate)
    Public ReadOnly Property AddTemplateCommand As DelegateCommand(Of AiVoiceLinkTemplateInformation)
        Get
            Return _AddTemplateCommand
        End Get
    End Property

    Private Sub AddTemplate(item As AiVoiceLinkTemplateInformation)
        ' Templates without sections are ignored.
        If item IsNot Nothing AndAlso item.Sections IsNot Nothing AndAlso item.Sections.Any Then
            ' An empty script is cleared first, so the template replaces blank sections instead of
            ' following them.
            If String.IsNullOrWhiteSpace(GetScriptText(VoiceLinkSections)) Then
                VoiceLinkSections.Clear()
            End If

            ' The sections used below come from the CloneEx copy, not from the template held in
            ' AvailableTemplates.
            Dim newTemplate As AiVoiceLinkTemplateInformation = CloneObject.CloneEx(item)

            ' With multiple sections allowed, the template's sections are appended. Otherwise
            ' their joined text overwrites the first section; for example, 'Hello' and 'Next
            ' {next_item}' become one section 'Hello', CRLF, 'Next {next_item}'.
            If AllowMultipleVoiceSections() Then
                VoiceLinkSections.AddRange(newTemplate.Sections)
            Else
                If VoiceLinkSections.Count = 0 Then
                    VoiceLinkSections.Add(New AiVoiceLinkSection)
                End If
                VoiceLinkSections.First.ScriptText = GetScriptText(newTemplate.Sections)
            End If
        End If
    End Sub

    Private _AvailableTemplates As List(Of AiVoiceLinkTemplateInformation)
    Public Property AvailableTemplates() As List(Of AiVoiceLinkTemplateInformation)
        Get
            Return _AvailableTemplates
        End Get
        Set(ByVal value As List(Of AiVoiceLinkTemplateInformation))
            If _AvailableTemplates Is Nothing OrElse Not _AvailableTemplates.Equals(value) Then
                _AvailableTemplates = value
                NotifyPropertyChanged("AvailableTemplates")
            End If
        End Set
    End Property
#End Region
#Region " Voice settings "
    Private Async Sub EditVoiceSettingsButton_Click(sender As Object, e As RoutedEventArgs) Handles EditVoiceSettingsButton.Click
        Dim voiceSettings As ElevenLabsVoiceSettings = Nothing
        ' Voice settings are stored in Params as JSON. Stored JSON is tried first, and JSON that
        ' cannot be parsed is treated as absent.
        If AiVoiceLink?.Params?.VoiceSettings > "" Then
            Try
                voiceSettings = Newtonsoft.Json.JsonConvert.DeserializeObject(Of ElevenLabsVoiceSettings)(AiVoiceLink?.Params?.VoiceSettings)
            Catch ex As Exception
                ' Well, we tried
            End Try
        End If

        ' If we have no voice settings, they could either not exist in the Params object, or the JSON could be corrupted.
        ' Either way, go and get the defaults.
        If voiceSettings Is Nothing Then
            ' Missing settings are fetched for the selected voice, or for an empty reference when
            ' no voice is selected. A failure message is shown, but the flow continues.
            Dim result As ObjectResult(Of ElevenLabsVoiceSettings) = Await ElevenLabsAiVoiceLinkGenerator.GetVoiceSettingsAsync(If(SelectedVoice?.Reference, ""), Log.StationSettings.AiVoiceLink)
            If result?.FailOrExceptionMessage > "" Then
                MessageBox.Show(result.FailOrExceptionMessage, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
            End If

            voiceSettings = result?.Result
        End If
        If voiceSettings Is Nothing Then
            ' Built-in defaults are the last fallback, so the settings dialog always receives an
            ' object.
            voiceSettings = ElevenLabsVoiceSettings.CreateDefault()
        End If

        Dim settingsWindow As New EditElevenLabsVoiceSettingsWindow(voiceSettings, SelectedVoice, Log.StationSettings.AiVoiceLink) With {
            .Owner = GetWindow(Me)
        }
        Dim dialogOutcome As Boolean? = settingsWindow.ShowDialog

        ' A nullable dialog result of Nothing counts as not confirmed, and settings are written
        ' back as JSON only when the dialog returns True.
        If dialogOutcome Then
            voiceSettings = settingsWindow.VoiceSettings
            If voiceSettings IsNot Nothing Then
                AiVoiceLink.Params.VoiceSettings = Newtonsoft.Json.JsonConvert.SerializeObject(voiceSettings)
            End If
        End If
    End Sub
#End Region
#Region " Download break notes "

    ''' <summary>
    ''' Called without being awaited from the Log setter. Any exception leaves
    ''' FuturiAudioAIBreaknotes unchanged, while a result without data sets it to Nothing.
    ''' </summary>
    Private Async Sub DownloadFuturiBreakNotesAsync()
        Try
            Dim generator As New FuturiAudioAiGenerator(Log.MyriadDatabase, Log.StationId)
            Dim result As ObjectResult(Of Dictionary(Of String, String)) = Await generator.DownloadAvailableBreaknotesAsync(Nothing)
            FuturiAudioAIBreaknotes = result?.Result
        Catch ex As Exception

        End Try
    End Sub
#End Region
#End Region
#Region " Read configurations "
    Private Async Function ReadVoiceConfigurationsAsync() As Task
        Dim config As New StationSettings.AiVoiceLinkSettingsClass
        config = Log.StationSettings.AiVoiceLink

        Dim voiceList As List(Of VoicesByLocale) = Nothing
        ' Asks the generator for the station's configured voice source for its voices. An unlisted
        ' source or a failed read leaves voiceList as Nothing.
        Select Case config.VoiceSource
            Case StationSettings.AiVoiceLinkSettingsClass.VoiceSourceEnum.LocalNeuralAI
                Dim result As ObjectResult(Of List(Of VoicesByLocale)) = Await New LocalAiVoiceLinkGenerator(config, Log?.MyriadDatabase?.FileLocations).GetAvailableVoicesAsync(False, Log.MyriadDatabase.DatabaseName, Log.StationId)
                voiceList = result?.Result
            Case StationSettings.AiVoiceLinkSettingsClass.VoiceSourceEnum.Google
                Dim result As ObjectResult(Of List(Of VoicesByLocale)) = Await New GoogleAiVoiceLinkGenerator(Log.MyriadDatabase, Log.StationInfo.FamilySettingsStationId, config).GetAvailableVoicesAsync(False, Log.MyriadDatabase.DatabaseName, Log.StationId)
                voiceList = result?.Result
            Case StationSettings.AiVoiceLinkSettingsClass.VoiceSourceEnum.MicrosoftAzure
                Dim result As ObjectResult(Of List(Of VoicesByLocale)) = Await New AzureAiVoiceLinkGenerator(config, Log?.MyriadDatabase?.FileLocations).GetAvailableVoicesAsync(False, Log.MyriadDatabase.DatabaseName, Log.StationId)
                voiceList = result?.Result
            Case StationSettings.AiVoiceLinkSettingsClass.VoiceSourceEnum.ElevenLabs
                Dim result As ObjectResult(Of List(Of VoicesByLocale)) = Await New ElevenLabsAiVoiceLinkGenerator(config, Log?.MyriadDatabase?.FileLocations).GetAvailableVoicesAsync(False, Log.MyriadDatabase.DatabaseName, Log.StationId)
                voiceList = result?.Result
        End Select

        ' A missing list becomes empty, so the default entry can still be inserted.
        If voiceList Is Nothing Then
            voiceList = New List(Of VoicesByLocale)
        End If
        Dim defaultVoiceLocale As New VoicesByLocale With {
            .Locale = "",
            .Language = My.Resources.DatabaseResources.UseStationDefaultParenthesesText
        }
        Dim defaultVoice As New FullVoiceInformation With {.DisplayName = My.Resources.GeneralResources.UseDefaultParenthesesText}
        defaultVoiceLocale.Voices = New List(Of FullVoiceInformation) From {defaultVoice}
        ' A 'use station default' locale holding one 'use default' voice is always placed first,
        ' so the list is never empty.
        voiceList.Insert(0, defaultVoiceLocale)
        AllVoicesByLocale = voiceList
    End Function
#End Region

    ''' <summary>
    ''' Load the supplied voiceLink
    ''' </summary>
    Public Async Function LoadDetailsAsync(sourceLog As MyriadLog, voiceLinkLogItem As LogItem, item As AiVoiceLinkItem, engine As MediaEngine, isClockEditorMode As Boolean) As Task
        ' Order matters. _Loading suppresses content checks during the assignments below. Voices
        ' are read before DisplaySelectedVoiceInfo so the stored voice can be matched. Sections
        ' are assigned after AiVoiceLink because the content check writes its Status.
        Try
            _Loading = True
            StationEnabler = Await sourceLog.MyriadDatabase.ReadStationEnablerCodeAsync(sourceLog.StationId, False, False, True)
            Log = sourceLog
            LogItem = voiceLinkLogItem
            MediaItem = voiceLinkLogItem?.MediaItem
            ClockEditorMode = isClockEditorMode

            If item Is Nothing Then
                ' A missing link is replaced with a fresh item, so later code can rely on
                ' AiVoiceLink being set.
                item = New AiVoiceLinkItem
            End If

            ' A token limit of zero or less is filled from the station's GPT maximum; for example,
            ' 0 becomes GptMaxTokens.
            If item.Params.OverrideMaxTokens <= 0 AndAlso sourceLog.StationSettings.AiVoiceLink IsNot Nothing Then
                item.Params.OverrideMaxTokens = sourceLog.StationSettings.AiVoiceLink.GptMaxTokens
            End If

            AiVoiceLink = item

            AvailableTemplates = Await Log.GetAiVoiceLinkTemplatesAsync

            Await ReadVoiceConfigurationsAsync()
            DisplaySelectedVoiceInfo()
            ' Assigned while _Loading is still True, so the setter's check leaves Status alone.
            ' The explicit check after the flag is cleared runs it once on the loaded script.
            VoiceLinkSections = New TrulyObservableCollection(Of AiVoiceLinkSection)(AiVoiceLink.Sections)
            SimpleMediaPlayerView.MediaEngine = engine
            SimpleMediaPlayerView.PeakFilesEnabled = sourceLog.MyriadDatabase.DatabaseSettings.Media.PeakFilesEnabled
            Await SimpleMediaPlayerView.SetMediaItemAsync(voiceLinkLogItem.MediaItem)

            _Loading = False
            CheckVoiceLinkContents()
        Catch ex As Exception
            ReportError("", ex)
        End Try
    End Function

    ''' <summary>
    ''' Finalises the link on OK. It copies the sections in, validates a manual script, sets the
    ''' status or offers to render audio, records a telemetry event, and closes the window.
    ''' </summary>
    Private Async Sub ProcessOkAsync()
        Try
            IsBusy = True

            Dim item As AiVoiceLinkItem = AiVoiceLink
            If ClockEditorMode Then
                ' If this is a clock voice link, then it can't have a media item ID
                item.MediaId = 0
            End If
            ' Sections are copied into the link before the checks below, so the link holds the
            ' final script.
            item.Sections = VoiceLinkSections.ToList

            Dim script As String = GetScriptText(VoiceLinkSections)
            ' A manual script must contain text; otherwise the window stays open.
            If item.Params.UseManualScript AndAlso String.IsNullOrWhiteSpace(script) Then
                MessageBox.Show(My.Resources.VoiceResources.YouNeedToEitherEnterAScriptForTheVoiceLinkOrResetToAutoGeneratedText, GetApplicationTitle(), MessageBoxButton.OK, MessageBoxImage.Warning)
                IsBusy = False
                Return
            End If


            ' We are either asking for auto-generation in general, or else all we've got is script tags that
            ' need to be populated before the media is generated but there's no media file
            Dim containsTags As Boolean = script.IndexOf("{", StringComparison.InvariantCultureIgnoreCase) >= 0
            ' In clock mode, a script with placeholders or no text is stored as Autogenerate. For
            ' example, 'Up next {next_item}' becomes Autogenerate even if it was ScriptOnly.
            If _ClockEditorMode And (containsTags Or String.IsNullOrWhiteSpace(script)) Then
                ' Clock editor always on autogenerate
                item.Status = AiVoiceLinkStatusEnum.Autogenerate
            ElseIf item.Status = AiVoiceLinkStatusEnum.ScriptOnly And script > "" Then
                ' Offered only for a ScriptOnly link with text. Cancel keeps the window open, Yes
                ' generates media, and No continues with the script alone.
                Select Case MessageBox.Show(My.Resources.VoiceResources.DoYouWantTheVoiceLinkAudioToBeGeneratedNowQuestion, GetApplicationTitle(), MessageBoxButton.YesNoCancel, MessageBoxImage.Question, MessageBoxResult.Yes)
                    Case MessageBoxResult.Cancel
                        IsBusy = False
                        Return
                    Case MessageBoxResult.Yes
                        ' The status becomes validated audio only when generation returns True. A
                        ' failed generation still continues to the OK path.
                        If Await GenerateMediaAsync() Then
                            AiVoiceLink.Status = AiVoiceLinkStatusEnum.ScriptMediaAudioValidated
                        End If
                    Case MessageBoxResult.No
                    Case Else
                End Select
            End If

            item = Nothing

            ' The GPT flag, the user-edit flag and the final status are recorded as strings in the
            ' telemetry event.
            Dim tagDetails As New Dictionary(Of String, String)
            tagDetails("VoiceLinkHasJustBeenGptGenerated") = _VoiceLinkHasJustBeenGptGenerated.ToString
            tagDetails("VoiceLinkScriptEditedByUser") = _VoiceLinkScriptEditedByUser.ToString
            tagDetails("VoiceLinkStatus") = AiVoiceLink.Status.ToString
            _WindowWatcher.TrackEvent("UserEditedAiVoiceLink", tagDetails, Nothing)
            _WindowWatcher.UserClickedOk()

            Try
                ' We need to be able to show this as a dialog (when showing the hidden tracks) or not when this is running as the cart player window
                DialogResult = True ' Failed if we are not displaying as a dialog window
            Catch

            End Try
            IsBusy = False
        Catch ex As Exception
            IsBusy = False
            ReportError("", ex)
        End Try
    End Sub
End Class
