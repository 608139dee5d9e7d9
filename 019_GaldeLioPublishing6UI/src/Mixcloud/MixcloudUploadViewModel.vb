' Edits a MixcloudUpload item for a Mixcloud upload form. File dialogs fill in its picture and
' audio paths, and commands add or remove tags, up to five per item. The item's own
' PropertyChanged events are relayed as change notices for the read-only flags the view binds to.
' Because the item field is declared WithEvents, assigning PublishItem also moves that relay to
' the new item.
Imports System.ComponentModel
Imports GaldeLio.Common6.UI
Imports GaldeLio.Publishing6.Mixcloud
Imports Microsoft.Win32
Imports Prism.Commands

Namespace Mixcloud
    Public Class MixcloudUploadViewModel
        Implements INotifyPropertyChanged

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Protected Friend Sub NotifyPropertyChanged(propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub

        ''' <summary>
        ''' Caps the tag count; both CanAddTag and AddTag compare against it.
        ''' </summary>
        Const MAX_TAGS As Integer = 5

        Public Property BrowsePictureFileCommand As DelegateCommand = New DelegateCommand(AddressOf BrowsePictureFile)

        Private Sub BrowsePictureFile()
            Dim newOfd = New OpenFileDialog With {
                .Filter = "Supported image formats (*.bmp, *.jpg, *.jpeg, *.gif, *.png)|*.bmp;*.jpg;*.jpeg;*.gif;*.png",
                .CheckFileExists = True,
                .Multiselect = False,
                .Title = My.Resources.Publishing6StringResources.SelectPictureFileDialogText
            }

            ' ShowDialog returns a nullable Boolean, so cancelling or closing the dialog leaves
            ' the current path unchanged.
            If newOfd.ShowDialog Then
                PublishItem.PictureFilename = newOfd.FileName
            End If
        End Sub

        Public Property BrowseAudioFileCommand As DelegateCommand = New DelegateCommand(AddressOf BrowseAudioFile)

        Private Sub BrowseAudioFile()
            Dim newOfd = New OpenFileDialog With {
                .Filter = "Supported audio formats (*.wav, *.mp2, *.mp3, *.aac, *.m4a, *.mp4, *.ogg)|*.wav;*.mp2;*.mp3;*.aac;*.m4a;*.mp4;*.ogg",
                .CheckFileExists = True,
                .Multiselect = False,
                .Title = My.Resources.Publishing6StringResources.SelectAudioFileDialogText
            }

            If newOfd.ShowDialog Then
                PublishItem.AudioFile = newOfd.FileName
            End If
        End Sub

        ''' <summary>
        ''' CanAddTag is the CanExecute check, so the bound control disables once five tags exist,
        ''' provided RaiseCanExecuteChanged is called after each change to the tag list.
        ''' </summary>
        Public Property AddTagCommand As DelegateCommand = New DelegateCommand(AddressOf AddTag, AddressOf CanAddTag)

        Private Function CanAddTag() As Boolean
            Return (_Item.Tags.Count < MAX_TAGS)
        End Function

        Public Property RemoveTagCommand As DelegateCommand(Of String) = New DelegateCommand(Of String)(AddressOf RemoveTag)

        Public Sub New(theItem As MixcloudUpload)
            PublishItem = theItem
        End Sub

        Private Sub RemoveTag(obj As String)
            If _Item IsNot Nothing Then
                _Item.Tags.Remove(obj)
                ' Removing a tag may bring the count back under the cap, so the add command
                ' re-queries CanAddTag.
                AddTagCommand.RaiseCanExecuteChanged()
            End If
        End Sub

        Private Sub AddTag()
            ' A second guard in case the command is invoked without consulting CanAddTag first.
            If _Item.Tags.Count = MAX_TAGS Then Return

            Dim tagInputBox = New GoodInputbox

            Dim gibParams As GoodInputBoxParams = New GoodInputBoxParams With {
                    .MaxAnswerLength = 50,
                    .ValidChars = GoodInputBoxParams.ValidCharsEnum.AllChars
                }

            tagInputBox.PromptText = My.Resources.Publishing6StringResources.EnterNameForTagColonText
            tagInputBox.Parameters = gibParams

            ' Answers that are empty or only whitespace are ignored.
            If tagInputBox.ShowDialog AndAlso Not String.IsNullOrWhiteSpace(tagInputBox.AnswerText.Trim()) Then

                ' Compares trimmed text without regard to case, so with "House" already present,
                ' an answer of " house " is not added.
                If _Item.Tags.Where(Function(str) String.Compare(str.Trim, tagInputBox.AnswerText.Trim, True) = 0).FirstOrDefault Is Nothing Then
                    _Item.Tags.Add(tagInputBox.AnswerText.Trim())
                End If
                ' Raised even when a duplicate was rejected; CanAddTag simply reports the same
                ' value again.
                AddTagCommand.RaiseCanExecuteChanged()
            End If
        End Sub

        ''' <summary>
        ''' WithEvents hooks the Handles clause below to whichever item is currently assigned, and
        ''' unhooks the previous one.
        ''' </summary>
        Private WithEvents _Item As MixcloudUpload

        Private Sub _Item_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _Item.PropertyChanged
            ' These strings must match the item's property names exactly. Each notice is mapped to
            ' the view-model property whose getter reads that item property.
            Select Case e.PropertyName
                Case "IsProAccount"
                    NotifyPropertyChanged("ProAccountChildControlIsEnabled")
                Case "HasSections"
                    NotifyPropertyChanged("CanDeleteSection")
                    NotifyPropertyChanged("CanEditSection")
            End Select
        End Sub

        Public Property PublishItem As MixcloudUpload
            Get
                Return _Item
            End Get
            Set(value As MixcloudUpload)
                ' When no item is set yet, any value is assigned, including Nothing. After that, a
                ' value that is Equal to the current item is ignored and raises no notice.
                If _Item Is Nothing OrElse Not _Item.Equals(value) Then
                    _Item = value
                    NotifyPropertyChanged(NameOf(PublishItem))
                End If
            End Set
        End Property

        ''' <summary>
        ''' CanEditSection and CanDeleteSection both mirror HasSections and are refreshed together
        ''' when it changes.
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
