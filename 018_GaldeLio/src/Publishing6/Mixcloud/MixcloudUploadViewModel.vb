' Wraps a MixcloudUpload item for the upload dialog. File-picking commands write the chosen paths
' into the item, and the tag commands edit its Tags collection. The item's PropertyChanged events
' are passed on as notifications for the view model's own derived enable flags. The constructor
' assigns PublishItem, and the WithEvents field then hooks that item. The derived properties and
' AddTag read _Item directly, so they expect an item to have been set.
Imports Prism.Commands
Imports Xceed.Wpf.Toolkit
Imports Microsoft.Win32
Imports System.ComponentModel
Imports GaldeLio.Common6
Imports GaldeLio.Common6.UI


Namespace Publishing6.Mixcloud

Public Class MixcloudUploadViewModel
    Implements INotifyPropertyChanged
    ''' <summary>
    ''' Limit on the number of tags; AddTag returns without prompting once Tags.Count equals it.
    ''' </summary>
    Private Const MAX_TAGS As Integer = 5

    ''' <summary>
    ''' Raises PropertyChanged for PublishItem and for the derived flags relayed from the item.
    ''' </summary>
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        Dim e As New PropertyChangedEventArgs(propName)
        RaiseEvent PropertyChanged(Me, e)
    End Sub
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Public Property BrowsePictureFileCommand As DelegateCommand = New DelegateCommand(AddressOf BrowsePictureFile)

    Private Sub BrowsePictureFile()
        Dim ofdlg As New OpenFileDialog
        ofdlg.Filter = "Supported image formats (*.bmp, *.jpg, *.jpeg, *.gif, *.png)|*.bmp;*.jpg;*.jpeg;*.gif;*.png"
        ofdlg.CheckFileExists = True
        ofdlg.Multiselect = False
        ofdlg.Title = "Select Picture file"

        ' ShowDialog returns a nullable Boolean, and only True (the user confirmed a file) changes
        ' the item; False or Nothing leave it untouched.
        If ofdlg.ShowDialog() Then
            Me.PublishItem.PictureFilename = ofdlg.FileName
        End If
    End Sub

    Public Property BrowseAudioFileCommand As DelegateCommand = New DelegateCommand(AddressOf BrowseAudioFile)

    Private Sub BrowseAudioFile()
        Dim ofdlg As New OpenFileDialog
        ofdlg.Filter = "Supported audio formats (*.wav, *.mp2, *.mp3, *.aac, *.m4a, *.mp4, *.ogg)|*.wav;*.mp2;*.mp3;*.aac;*.m4a;*.mp4;*.ogg"
        ofdlg.CheckFileExists = True
        ofdlg.Multiselect = False
        ofdlg.Title = "Select Audio file"

        If ofdlg.ShowDialog() Then
            Me.PublishItem.AudioFile = ofdlg.FileName
        End If
    End Sub

    Public Property AddTagCommand As DelegateCommand = New DelegateCommand(AddressOf AddTag)
    Public Property RemoveTagCommand As DelegateCommand(Of String) = New DelegateCommand(Of String)(AddressOf RemoveTag)

    Public Sub New(theItem As MixcloudUpload)
        Me.PublishItem = theItem
    End Sub

    ''' <summary>
    ''' Removes the given tag text from the item's Tags and does nothing when no item is set.
    ''' </summary>
    Private Sub RemoveTag(obj As String)
        If _Item IsNot Nothing Then
            _Item.Tags.Remove(obj)
        End If
    End Sub

    ''' <summary>
    ''' Prompts for one tag of at most 50 characters and adds it trimmed, unless it is blank or
    ''' matches an existing tag. Matching ignores case and surrounding spaces: with "House" present,
    ''' the answer " house " adds nothing.
    ''' </summary>
    Private Sub AddTag()
        If _Item.Tags.Count = MAX_TAGS Then
            Exit Sub
        End If

        Dim ib As GoodInputbox = New GoodInputbox()
        Dim ibp As GoodInputBoxParams = New GoodInputBoxParams With {.MaxAnswerLength = 50, .ValidChars = GoodInputBoxParams.ValidCharsEnum.None}
        ib.PromptText = "Enter the name for the new tag:"
        ib.Parameters = ibp
        If ib.ShowDialog() Then
            If Not String.IsNullOrWhiteSpace(ib.AnswerText.Trim()) Then
                ' String.Compare with ignoreCase True gives 0 for a case-insensitive match.
                Dim existing = _Item.Tags.Where(Function(str) String.Compare(str.Trim, ib.AnswerText.Trim, True) = 0).FirstOrDefault
                If existing Is Nothing Then
                    _Item.Tags.Add(ib.AnswerText.Trim)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' WithEvents makes the Handles clause follow whichever item is currently assigned, detaching
    ''' from the previous one.
    ''' </summary>
    Private WithEvents _Item As MixcloudUpload

    Public Property PublishItem As MixcloudUpload
        Get
            Return _Item
        End Get
        Set(ByVal value As MixcloudUpload)
            ' Raises the notification only when the value differs by Equals; the first assignment
            ' always raises because _Item is still Nothing.
            If _Item Is Nothing OrElse Not _Item.Equals(value) Then
                _Item = value
                NotifyPropertyChanged("PublishItem")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Translates item property names into the view model property names that read them, so
    ''' bindings on those flags re-evaluate.
    ''' </summary>
    Private Sub _Item_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _Item.PropertyChanged
        Select Case e.PropertyName
            Case "IsProAccount"
                NotifyPropertyChanged("ProAccountChildControlIsEnabled")
            Case "HasSections"
                NotifyPropertyChanged("CanDeleteSection")
                NotifyPropertyChanged("CanEditSection")
        End Select
    End Sub

    ''' <summary>
    ''' CanEditSection and CanDeleteSection both mirror HasSections.
    ''' </summary>
    Public ReadOnly Property CanEditSection As Boolean
        Get
            Return _Item.HasSections
        End Get
    End Property

    Public ReadOnly Property CanDeleteSection As Boolean
        Get
            Return _Item.HasSections
        End Get
    End Property

    Public ReadOnly Property ProAccountChildControlIsEnabled As Boolean
        Get
            Return _Item.IsProAccount
        End Get
    End Property
End Class
End Namespace
