' Holds the choices for one social-media post: nullable flags for each destination and for in-app
' notification, the message text, and a shared length cap. The flag setters raise PropertyChanged
' through NotifyPropertyChanged so a bound view can react. MessageToPost is stored without raising
' any notification, and MaxMessageLength is read-only at 300 for every instance.
Imports System.ComponentModel

Namespace SocialMedia

    Public Class SocialMediaPostParams
        Implements INotifyPropertyChanged

        Public Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Raises PropertyChanged with this instance as sender; Protected Friend lets derived
        ''' classes and code in the same assembly signal a change under any property name.
        ''' </summary>
        Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub

        Private _PostToFacebook As Boolean?
        Public Property PostToFacebook() As Boolean?
            Get
                Return _PostToFacebook
            End Get
            Set(ByVal value As Boolean?)
                ' An unset field always takes the new value and notifies, even when the new value
                ' is also Nothing; a set field notifies only when Equals reports a difference.
                ' Example: Nothing to False notifies, False again is skipped, then Nothing
                ' notifies because a held value never equals Nothing, and a second Nothing
                ' notifies again because the field is unset.
                If Not _PostToFacebook.HasValue OrElse Not _PostToFacebook.Equals(value) Then
                    _PostToFacebook = value
                    NotifyPropertyChanged("PostToFacebook")
                End If
            End Set
        End Property

        Private _PostToBluesky As Boolean?
        Public Property PostToBluesky As Boolean?
            Get
                Return _PostToBluesky
            End Get
            Set(ByVal value As Boolean?)
                ' Same rule as PostToFacebook: notify on the first assignment from unset, or on
                ' any real change.
                If Not _PostToBluesky.HasValue OrElse Not _PostToBluesky.Equals(value) Then
                    _PostToBluesky = value
                    NotifyPropertyChanged("PostToBluesky")
                End If
            End Set
        End Property

        Private _PostToTwitter As Boolean?
        Public Property PostToTwitter() As Boolean?
            Get
                Return _PostToTwitter
            End Get
            Set(ByVal value As Boolean?)
                If Not _PostToTwitter.HasValue OrElse Not _PostToTwitter.Equals(value) Then
                    _PostToTwitter = value
                    NotifyPropertyChanged("PostToTwitter")
                End If
            End Set
        End Property

        Private _InAppNotification As Boolean?
        Public Property InAppNotification() As Boolean?
            Get
                Return _InAppNotification
            End Get
            Set(ByVal value As Boolean?)
                If Not _InAppNotification.HasValue OrElse Not _InAppNotification.Equals(value) Then
                    _InAppNotification = value
                    NotifyPropertyChanged("InAppNotification")
                End If
            End Set
        End Property

        Private _MessageToPost As String
        Public Property MessageToPost As String
            Get
                Return _MessageToPost
            End Get
            Set(value As String)
                _MessageToPost = value
            End Set
        End Property

        Private Shared _MaxMessageLength As Integer = 300
        Public Shared ReadOnly Property MaxMessageLength As Integer
            Get
                Return SocialMediaPostParams._MaxMessageLength
            End Get
        End Property

    End Class

End Namespace
