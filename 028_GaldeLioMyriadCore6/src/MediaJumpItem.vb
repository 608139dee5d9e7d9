' Describes one jump target for a media item as a media id, a caption and an image key, each
' announcing changes through PropertyChanged. Setters fire only on a differing value, and every
' constructor fills the object through those same setters.
Imports System.ComponentModel

Public Class MediaJumpItem
	Implements INotifyPropertyChanged

	Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
	Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
		RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
	End Sub

#Region " Properties "
	''' <summary>
	''' Corresponding Media.MediaId
	''' </summary>
	Public Property MediaId() As Integer
		Get
			Return _MediaId
		End Get
		Set(ByVal value As Integer)
			If Not _MediaId.Equals(value) Then
				_MediaId = value
				NotifyPropertyChanged("MediaId")
			End If
		End Set
	End Property
	Private _MediaId As Integer

	''' <summary>
	''' Caption for the jump target.
	''' </summary>
	Public Property Caption() As String
		Get
			Return _Caption
		End Get
		Set(ByVal value As String)
			' With no caption yet, any assignment notifies. After that, String.Equals compares
			' ordinally, so a change of letter case alone still counts as a change.
			If _Caption Is Nothing OrElse Not _Caption.Equals(value) Then
				_Caption = value
				NotifyPropertyChanged("Caption")
			End If
		End Set
	End Property
	Private _Caption As String

	Public Property ImageKey() As String
		Get
			Return _ImageKey
		End Get
		Set(ByVal value As String)
			If _ImageKey Is Nothing OrElse Not _ImageKey.Equals(value) Then
				_ImageKey = value
				NotifyPropertyChanged("ImageKey")
			End If
		End Set
	End Property
	Private _ImageKey As String
#End Region

#Region " New() "
	Public Sub New()
		MyBase.New()
	End Sub

	Public Sub New(ByVal copyFromJump As MediaJumpItem)
		MyBase.New()
		' A Nothing source leaves every property at its default (0 and Nothing) instead of
		' throwing.
		If copyFromJump IsNot Nothing Then
			With copyFromJump
				MediaId = .MediaId
				Caption = .Caption
				ImageKey = .ImageKey
			End With
		End If
	End Sub

	Public Sub New(ByVal mediaId As Integer, ByVal caption As String, ByVal imageKey As String)
		' Assigning a mediaId of 0 raises no event because the field already holds 0.
		Me.MediaId = mediaId
		Me.Caption = caption
		Me.ImageKey = imageKey
	End Sub
#End Region
End Class
