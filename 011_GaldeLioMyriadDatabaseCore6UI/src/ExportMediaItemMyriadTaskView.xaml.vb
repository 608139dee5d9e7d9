' Provides the editor view for an export-media task, whose parameters hold a target path, an
' export mode (an audio file in a folder, or a ZIP) and an optional custom audio format.
' _taskParams is declared WithEvents, so every property change on it reaches
' _taskParams_PropertyChanged. That handler rewrites ExportFilePath through
' GetExportFilepathMatchingOptions, which keeps the extension in step with the mode and format.
' The format-chooser and save-dialog commands edit the same object and rely on that handler or the
' same helper. MyriadDatabase must be set before the dialog or the non-custom-format path is used,
' because the primary audio format is read from its settings.
Imports System.ComponentModel
Imports System.Windows
Imports GaldeLio.Directory6
Imports GaldeLio.MyriadDatabaseCore6.MyriadTasks
Imports GaldeLio.MyriadDatabaseCore6.MyriadTasks.ExportMediaItemMyriadTask
Imports GaldeLio.MyriadMediaEngineCore6.MediaChecking
Imports Newtonsoft.Json
Imports Prism.Commands

Public Class ExportMediaItemMyriadTaskView
    Implements IMyriadTaskView, INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub

    Public Sub New(taskInfo As MyriadTaskInfo)
        InitializeComponent()
        Try
            ' If taskInfo is missing, the JSON is unreadable, or it deserializes to Nothing,
            ' default parameters are used instead, so _taskParams is always set after
            ' construction.
            Me.TaskParams = If(JsonConvert.DeserializeObject(Of ExportMediaItemTaskParams)(taskInfo?.ParamsString), New ExportMediaItemTaskParams)
        Catch ex As Exception
            Me.TaskParams = New ExportMediaItemTaskParams
        End Try
    End Sub


    Private _EditAudioFormatCommand As New DelegateCommand(AddressOf EditAudioFormat)

    Public ReadOnly Property EditAudioFormatCommand As DelegateCommand
        Get
            Return _EditAudioFormatCommand
        End Get
    End Property

    Private Sub EditAudioFormat()
        ' The chooser receives the current AudioFormat and returns whether the user changed it.
        Dim changed As Boolean = Multimedia6.UI.MultimediaUIMethods.ShowFormatChooser(_taskParams.AudioFormat, Me, Multimedia6.AudioFormat.FormatTypeEnum.AllAudio, Multimedia6.AudioFormat.FormatChooserSectionEnum.All)
        If changed Then
            ' In Folder mode a non-blank path gets the new format's extension, so the file name
            ' matches the chosen format.
            If _taskParams.ExportMode = ExportMediaItemMyriadTask.ExportModeEnum.Folder AndAlso Not String.IsNullOrWhiteSpace(_taskParams.ExportFilePath) Then
                _taskParams.ExportFilePath = IO.Path.ChangeExtension(_taskParams.ExportFilePath, Multimedia6.MultimediaMethods.GetAudioFileExtension(_taskParams.AudioFormat.FormatType))
            End If
        End If
    End Sub

    Private _ChangeExportLocationCommand As New DelegateCommand(AddressOf ChangeExportLocation)

    Public ReadOnly Property ChangeExportLocationCommand As DelegateCommand
        Get
            Return _ChangeExportLocationCommand
        End Get
    End Property

    Private Sub ChangeExportLocation()


        Dim dlg = New Microsoft.Win32.SaveFileDialog

        Dim audioFormat As Multimedia6.AudioFormat
        ' The dialog filter follows the format the export will actually use: the custom one, or
        ' otherwise the database's primary audio format.
        If _taskParams.UseCustomAudioFormat Then
            audioFormat = _taskParams.AudioFormat
        Else
            audioFormat = MyriadDatabase.DatabaseSettings.Media.PrimaryAudioFormat
        End If

        Dim filter As String
        If _taskParams.ExportMode = ExportMediaItemMyriadTask.ExportModeEnum.Folder Then
            filter = Multimedia6.MultimediaApi.GetExportFormatFilter(audioFormat.FormatType, "|")
        Else
            filter = "ZIP Files (*.zip)|*.zip"
        End If

        ' A trailing separator is removed before appending the All Files pair, so the filter does
        ' not contain an empty segment; for example "X|*.x|" becomes "X|*.x|All Files (*.*)|*.*".
        If Right(filter, 1) = "|" Then
            filter = filter.Remove(filter.Count - 1)
        End If
        filter &= "|All Files (*.*)|*.*"

        dlg.Filter = filter
        dlg.InitialDirectory = IO.Path.GetDirectoryName(_taskParams.ExportFilePath)


        ' The suggested name already carries the extension for the current mode and format.
        dlg.FileName = IO.Path.GetFileName(GetExportFilepathMatchingOptions(_taskParams.ExportFilePath))
        dlg.Title = My.Resources.DatabaseResources.SelectFileToSaveToText

        ' Choosing an existing file raises no overwrite prompt.
        dlg.OverwritePrompt = False

        Dim result As Boolean? = dlg.ShowDialog(HelperWpf.FindParent(Of Window)(Me))
        If result.GetValueOrDefault Then
            ' Whatever extension the user typed is replaced by the one that matches the current
            ' mode and format.
            _taskParams.ExportFilePath = GetExportFilepathMatchingOptions(dlg.FileName)
        End If
    End Sub

#Region "Interface"


    Public Property MyriadDatabase As MyriadDatabase Implements IMyriadTaskView.MyriadDatabase

    Private _CurrentUser As MyriadUser

    Public Property CurrentUser As MyriadUser Implements IMyriadTaskView.CurrentUser
        Get
            Return _CurrentUser
        End Get
        Set(value As MyriadUser)
            If _CurrentUser Is Nothing OrElse Not _CurrentUser.Equals(value) Then
                _CurrentUser = value
                NotifyPropertyChanged("CurrentUser")
            End If
        End Set
    End Property

    Private _DirectoryDatabase As DirectoryDatabase

    Public Property DirectoryDatabase As DirectoryDatabase Implements IMyriadTaskView.DirectoryDatabase
        Get
            Return _DirectoryDatabase
        End Get
        Set(value As DirectoryDatabase)
            If _DirectoryDatabase Is Nothing OrElse Not _DirectoryDatabase.Equals(value) Then
                _DirectoryDatabase = value
                NotifyPropertyChanged("DirectoryDatabase")
            End If
        End Set
    End Property

    ''' <summary>
    ''' WithEvents rewires the PropertyChanged handler each time the TaskParams setter assigns a new
    ''' object.
    ''' </summary>
    Private WithEvents _taskParams As ExportMediaItemTaskParams

    Public Property TaskParams As MyriadTaskParamsBase Implements IMyriadTaskView.TaskParams
        Get
            Return _taskParams
        End Get
        Set(value As MyriadTaskParamsBase)
            If _taskParams Is Nothing OrElse Not _taskParams.Equals(value) Then
                _taskParams = DirectCast(value, ExportMediaItemTaskParams)
                NotifyPropertyChanged("TaskParams")
            End If
        End Set
    End Property

    Public Sub ValidateTaskParams() Implements IMyriadTaskView.ValidateTaskParams
        ' The path must not be blank. With a custom format, in Folder mode its extension must
        ' also map to the chosen format type.
        If String.IsNullOrWhiteSpace(_taskParams.ExportFilePath) Then
            Throw New Exception(My.Resources.DatabaseResources.ExportFilenameCannotBeEmptyText)
        ElseIf _taskParams.UseCustomAudioFormat AndAlso _taskParams.ExportMode = ExportMediaItemMyriadTask.ExportModeEnum.Folder AndAlso
            Not Multimedia6.MultimediaMethods.GetAudioFormatTypeFromFileExtension(_taskParams.ExportFilePath) = _taskParams.AudioFormat.FormatType Then
            Throw New Exception(My.Resources.DatabaseResources.ExportFilenameHasDifferentFileExtensionToAudioFormatText)
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Builds a path that keeps the existing directory and base name but swaps in the extension for
    ''' the current mode and format. For example, "D:\Out\track.wav" in ZIP mode gives
    ''' "D:\Out\track.zip". A blank path gives "C:\Exports\" plus the media item's file title plus
    ''' the extension, with no Combine step. Applied to its own output, the function returns the
    ''' same path.
    ''' </summary>
    Private Function GetExportFilepathMatchingOptions(existingFilePath As Object) As String
        ' Get filename with same options as below, but with same directory
        Dim res As String = ""
        Dim existingDirectory As String = Nothing
        If String.IsNullOrWhiteSpace(CStr(existingFilePath)) Then
            res = "C:\Exports\" & MyriadMedia.GetMediaItemFileTitle(_taskParams.MediaId)
        Else
            existingDirectory = System.IO.Path.GetDirectoryName(CStr(existingFilePath))
            res = System.IO.Path.GetFileNameWithoutExtension(CStr(existingFilePath))
        End If


        If _taskParams.ExportMode = ExportMediaItemMyriadTask.ExportModeEnum.Folder Then
            ' Folder mode uses the custom format's extension when one is enabled, otherwise the
            ' extension of the database's primary format; MultimediaMethods supplies the
            ' extension, and the dot is added here.
            If _taskParams.UseCustomAudioFormat Then
                res &= "." & Multimedia6.MultimediaMethods.GetAudioFileExtension(_taskParams.AudioFormat.FormatType)
            Else
                res &= "." & Multimedia6.MultimediaMethods.GetAudioFileExtension(MyriadDatabase.DatabaseSettings.Media.PrimaryAudioFormat.FormatType)
            End If

        Else
            res &= ".zip"
        End If

        ' Stays Nothing only when the input was blank, since the default path already contains its
        ' folder.
        If existingDirectory IsNot Nothing Then
            res = System.IO.Path.Combine(existingDirectory, res)
        End If

        Return res

    End Function

    Private Sub _taskParams_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _taskParams.PropertyChanged
        Select Case e.PropertyName
            ' Any change to the path, format or mode re-derives the path; because the derivation
            ' returns its own input unchanged, a repeated pass gives the same value.
            Case "ExportFilePath", "AudioFormat",
                "ExportMode"
                _taskParams.ExportFilePath = GetExportFilepathMatchingOptions(_taskParams.ExportFilePath)
        End Select
    End Sub

    ''' <summary>
    ''' Needs no setup and returns an already completed task.
    ''' </summary>
    Public Async Function InitialiseViewAsync(isNew As Boolean) As Task Implements IMyriadTaskView.InitialiseViewAsync
        Await Task.CompletedTask
    End Function

End Class
