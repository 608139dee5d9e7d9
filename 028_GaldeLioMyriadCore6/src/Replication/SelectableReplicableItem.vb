' Pairs an IReplicableItem with a selection flag and a replication mode. Each setter raises
' PropertyChanged, named after its property, only when the value changes.
Imports System.ComponentModel


Namespace Replication
''' <summary>An Item that can be selected and replicated.</summary>
Public Class SelectableReplicableItem
	Implements INotifyPropertyChanged

#Region " PropertyChanged "
#Region " Event "
	Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
	Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
		RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
	End Sub
#End Region
#End Region

#Region " PROPERTIES "
	Public Property Item() As IReplicableItem
		Get
			Return _Item
		End Get
		Set(ByVal value As IReplicableItem)
			' While no item is held, any assignment notifies, including Nothing. Otherwise the
			' item's own Equals decides whether the new value counts as a change.
			If _Item Is Nothing OrElse Not _Item.Equals(value) Then
				_Item = value
				NotifyPropertyChanged("Item")
			End If
		End Set
	End Property
	Private _Item As IReplicableItem

	Public Property IsSelected() As Boolean
		Get
			Return _IsSelected
		End Get
		Set(ByVal value As Boolean)
			If Not _IsSelected.Equals(value) Then
				_IsSelected = value
				NotifyPropertyChanged("IsSelected")
			End If
		End Set
	End Property
	Private _IsSelected As Boolean

	Public Property ReplicationMode() As ReplicationModeEnum
		Get
			Return _ReplicationMode
		End Get
		Set(ByVal value As ReplicationModeEnum)
			If Not _ReplicationMode.Equals(value) Then
				_ReplicationMode = value
				NotifyPropertyChanged("ReplicationMode")
			End If
		End Set
	End Property
	Private _ReplicationMode As ReplicationModeEnum
#End Region

#Region " Constructors "
	Public Sub New()
	End Sub

	''' <summary>
	''' Values go through the setters, so an isSelected of False or a mode equal to the enum's
	''' default value raises no event.
	''' </summary>
	Public Sub New(ByVal item As IReplicableItem, ByVal isSelected As Boolean, ByVal mode As ReplicationModeEnum)
		Me.Item = item
		Me.IsSelected = isSelected
		Me.ReplicationMode = mode
	End Sub
#End Region

End Class
End Namespace
