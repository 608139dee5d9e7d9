' Holds a playlist's name, path, duration and item count as bindable properties; each setter
' stores the value and raises PropertyChanged, with the property's name, only when the value
' differs, so bound views refresh without redundant notifications.
Namespace AutoPlayer
    Public Class AutoPlayerPlaylistInfo
        Implements System.ComponentModel.INotifyPropertyChanged

        Public Event PropertyChanged(sender As Object, e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Protected Friend, so derived classes and code in this assembly can raise a notification
        ''' without assigning a property.
        ''' </summary>
        Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propName))
        End Sub

        Private _Name As String
        Public Property Name() As String
            Get
                Return Me._Name
            End Get
            Set(value As String)
                ' While the field is Nothing, every assignment notifies, even Nothing again;
                ' otherwise String.Equals compares ordinally and case-sensitively, so changing "a"
                ' to "A" notifies.
                If IsNothing(Me._Name) OrElse Not Me._Name.Equals(value) Then
                    Me._Name = value
                    NotifyPropertyChanged("Name")
                End If
            End Set
        End Property

        Private _Path As String
        Public Property Path() As String
            Get
                Return Me._Path
            End Get
            Set(value As String)
                If IsNothing(Me._Path) OrElse Not Me._Path.Equals(value) Then
                    Me._Path = value
                    NotifyPropertyChanged("Path")
                End If
            End Set
        End Property

        Private _Duration As TimeSpan
        Public Property Duration() As TimeSpan
            Get
                Return Me._Duration
            End Get
            Set(value As TimeSpan)
                ' The field starts at TimeSpan.Zero, so first assigning zero raises no event.
                If Not Me._Duration.Equals(value) Then
                    Me._Duration = value
                    NotifyPropertyChanged("Duration")
                End If
            End Set
        End Property

        Private _ItemCount As Integer
        Public Property ItemCount As Integer
            Get
                Return Me._ItemCount
            End Get
            Set(value As Integer)
                ' The count starts at 0, so an initial assignment of 0 notifies nothing.
                If Not Me._ItemCount.Equals(value) Then
                    Me._ItemCount = value
                    NotifyPropertyChanged("ItemCount")
                End If
            End Set
        End Property
    End Class
End Namespace
