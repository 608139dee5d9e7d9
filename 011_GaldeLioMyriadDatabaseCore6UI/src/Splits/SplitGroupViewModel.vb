' A view model wraps a SplitGroup model together with an optional MediaItem and exposes read-only
' display values computed from them: a caption, an assignment flag and a length string. Because
' those values have no setters of their own, the Model setter also raises notifications for
' Caption, LengthString and HasAssignment, and the MediaItem setter raises one for Caption. A
' bound view therefore refreshes the computed values whenever either source is replaced.
Imports System.ComponentModel
Imports GaldeLio.MyriadCore6.Splits
Imports GaldeLio.MyriadMediaEngineCore6

Namespace Splits

    Public Class SplitGroupViewModel
        Implements INotifyPropertyChanged

        Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

        Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
        End Sub


#Region "UI Properties"

        Private _Model As SplitGroup
        Public Property Model As SplitGroup
            Get
                Return _Model
            End Get
            Set(value As SplitGroup)
                If _Model Is Nothing OrElse Not _Model.Equals(value) Then
                    _Model = value
                    NotifyPropertyChanged("Model")
                    NotifyPropertyChanged("Caption")
                    NotifyPropertyChanged("LengthString")
                    NotifyPropertyChanged("HasAssignment")
                End If
            End Set
        End Property

        Private _MediaItem As MediaItem
        Public Property MediaItem As MediaItem
            Get
                Return _MediaItem
            End Get
            Set(value As MediaItem)
                If _MediaItem Is Nothing OrElse Not _MediaItem.Equals(value) Then
                    _MediaItem = value
                    NotifyPropertyChanged("MediaItem")
                    NotifyPropertyChanged("Caption")
                End If
            End Set
        End Property

        Public ReadOnly Property Caption As String
            Get
                ' When a model is present its GroupTitle wins, even if empty, and the MediaItem is
                ' ignored; the media summary is used only when there is no model.
                If Model IsNot Nothing Then Return Model.GroupTitle
                If _MediaItem Is Nothing Then Return ""
                Return _MediaItem.Summary
            End Get
        End Property

        Public ReadOnly Property HasAssignment As Boolean
            Get
                If Model Is Nothing Then Return False
                ' Only a strictly positive effective length counts as an assignment, so a
                ' zero-length group reports False here.
                Return Model.EffectiveLength > TimeSpan.Zero
            End Get
        End Property

        Public ReadOnly Property LengthString As String
            Get
                ' Exit Property returns the default for String, which is Nothing, so the bound
                ' text is empty when there is no model.
                If Model Is Nothing Then Exit Property
                ' Only negative lengths are suppressed, so a zero length still produces formatted
                ' text even though HasAssignment reports False for it.
                If Model.EffectiveLength < TimeSpan.Zero Then Exit Property
                Return TrimmedTime(RoundUpToSecond(Model.EffectiveLength), TrimTimeParts.LSecs)
            End Get
        End Property

#End Region

        Public Sub New()
        End Sub

        Public Sub New(group As SplitGroup)
            ' Assigning through the property raises the same notifications as a later set,
            ' although no handlers can be attached yet at construction time.
            Model = group
        End Sub

    End Class

End Namespace
