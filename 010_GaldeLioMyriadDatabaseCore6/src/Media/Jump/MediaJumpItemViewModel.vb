' Wraps a MediaJumpItem for binding and adds HasImage and an Image looked up in the application
' resources by the item's image key. Changes to the wrapped item's ImageKey are passed on as
' changes to both derived properties, and replacing the item raises all three.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Media.Imaging
Imports GaldeLio.MyriadCore6

Namespace Media.Jump
Public Class MediaJumpItemViewModel
    Implements INotifyPropertyChanged

    Public Sub New()

    End Sub
    Public Sub New(jumpItem As MediaJumpItem)
        Me.JumpItem = jumpItem
    End Sub
    Public Sub New(mediaId As Integer, caption As String, imageKey As String)
        JumpItem = New MediaJumpItem(mediaId, caption, imageKey)
    End Sub


    Private WithEvents _JumpItem As MediaJumpItem
    Private Sub _JumpItem_PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Handles _JumpItem.PropertyChanged
        If e.PropertyName = "ImageKey" Then
            NotifyPropertyChanged("HasImage")
            NotifyPropertyChanged("Image")
        End If
    End Sub
    Public Property JumpItem As MediaJumpItem
        Get
            Return _JumpItem
        End Get
        Set(value As MediaJumpItem)
            ' When both the old and the new item are Nothing, the first test is still true, so the
            ' notifications are raised.
            If _JumpItem Is Nothing OrElse Not _JumpItem.Equals(value) Then
                _JumpItem = value
                NotifyPropertyChanged("JumpItem")
                NotifyPropertyChanged("HasImage")
                NotifyPropertyChanged("Image")
            End If
        End Set
    End Property

    Public ReadOnly Property HasImage As Boolean
        Get
            ' False for a missing item or for a key that is empty or whitespace.
            Return Not String.IsNullOrWhiteSpace(_JumpItem?.ImageKey)
        End Get
    End Property
    Public ReadOnly Property Image As BitmapImage
        Get
            ' Only a null or empty key counts as missing here, so a whitespace key still reaches
            ' the lookup below.
            If String.IsNullOrEmpty(_JumpItem?.ImageKey) Then Return Nothing
            Try
                ' FindResource throws when the key is not found, and a resource that is not a
                ' BitmapImage fails the conversion; both cases end in the Catch.
                Return Application.Current.FindResource(_JumpItem?.ImageKey)
            Catch ex As Exception
                Try
                    ' Clearing the key marks the item as having no image. Because ImageKey changes
                    ' are passed on, this re-raises HasImage and Image, and later reads return
                    ' Nothing early without another lookup.
                    _JumpItem.ImageKey = ""
                Catch ex2 As Exception

                End Try
                Return Nothing
            End Try
        End Get
    End Property

#Region "Implement INotifyPropertyChanged Event"
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Trigger Property Changed - all subproperites can call this to pass up various changes of state
    ''' </summary>
    ''' <param name="propName"></param>
    Protected Friend Sub NotifyPropertyChanged(propName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
    End Sub
#End Region

End Class
End Namespace
