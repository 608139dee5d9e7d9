Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports GaldeLio.MyriadMediaEngineCore6

Namespace FutureMoves
	''' <summary>
	''' A future move with what displaying it needs: its station's name and the station attributes
	''' its settings add and remove (filled by MyriadMedia.ResolveFutureMovesViewModelStationAttributes).
	''' </summary>
	Public Class MediaItemFutureMoveViewModel
		Implements INotifyPropertyChanged

		Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

		Protected Friend Sub NotifyPropertyChanged(propName As String)
			RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
		End Sub

		Public Sub New(futureMove As MediaItemFutureMove, isNew As Boolean)
			Me.FutureMove = futureMove
			Me.IsNew = isNew
		End Sub

		Public ReadOnly Property FutureMove As MediaItemFutureMove
		Public ReadOnly Property IsNew As Boolean

		Public ReadOnly Property Settings As MediaItemFutureMoveSettings
			Get
				Return FutureMove?.Settings
			End Get
		End Property

		Private _StationName As String
		Public Property StationName As String
			Get
				Return _StationName
			End Get
			Set(value As String)
				If _StationName = value Then Return
				_StationName = value
				NotifyPropertyChanged("StationName")
			End Set
		End Property

		Private _AttributeInfosToAdd As New ObservableCollection(Of StationAttribute)
		Public Property AttributeInfosToAdd As ObservableCollection(Of StationAttribute)
			Get
				Return _AttributeInfosToAdd
			End Get
			Set(value As ObservableCollection(Of StationAttribute))
				_AttributeInfosToAdd = value
				NotifyPropertyChanged("AttributeInfosToAdd")
				NotifyPropertyChanged("SettingsSummary")
			End Set
		End Property

		Private _AttributeInfosToRemove As New ObservableCollection(Of StationAttribute)
		Public Property AttributeInfosToRemove As ObservableCollection(Of StationAttribute)
			Get
				Return _AttributeInfosToRemove
			End Get
			Set(value As ObservableCollection(Of StationAttribute))
				_AttributeInfosToRemove = value
				NotifyPropertyChanged("AttributeInfosToRemove")
				NotifyPropertyChanged("SettingsSummary")
			End Set
		End Property

		''' <summary>
		''' The attributes added and removed, e.g. "+ Gold, + Upbeat; - Recurrent".
		''' </summary>
		Public ReadOnly Property SettingsSummary As String
			Get
				Dim parts As New List(Of String)
				If AttributeInfosToAdd?.Count > 0 Then parts.Add(String.Join(", ", AttributeInfosToAdd.Select(Function(a) "+ " & a.Description)))
				If AttributeInfosToRemove?.Count > 0 Then parts.Add(String.Join(", ", AttributeInfosToRemove.Select(Function(a) "- " & a.Description)))
				Return String.Join("; ", parts)
			End Get
		End Property
	End Class
End Namespace
