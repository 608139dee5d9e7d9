' Holds five optional percentages (energy, tempo, texture, mood and burnout) as nullable doubles
' and reports changes through PropertyChanged. Every property uses the same setter: it compares
' the incoming value with its backing field and raises the event, named after the property, only
' when the value differs or the field is still empty. Each property also carries a short
' DataMember name with EmitDefaultValue set to False.
Imports System.ComponentModel
Imports System.Runtime.Serialization

Public Class ItemCharacteristicPercentages
	Implements INotifyPropertyChanged

#Region " PropertyChanged "
#Region " Event "
	Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
	''' <summary>
	''' All five setters share this method, and each passes its own property name as a literal, so
	''' renaming a property means updating that string too.
	''' </summary>
	Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
		RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
	End Sub
#End Region
#End Region

	<DataMember(EmitDefaultValue:=False, Name:="EnergyP")>
	Public Property EnergyPercentage() As Double?
		Get
			Return _EnergyPercentage
		End Get
		Set(ByVal value As Double?)
			' An empty field always takes this branch, so assigning Nothing to an unset property
			' still raises the event. Otherwise Nullable.Equals decides: 0.5 then 0.5 is skipped,
			' while 0.5 then Nothing clears the field and notifies.
			If Not _EnergyPercentage.HasValue OrElse Not _EnergyPercentage.Equals(value) Then
				_EnergyPercentage = value
				NotifyPropertyChanged("EnergyPercentage")
			End If
		End Set
	End Property
	Private _EnergyPercentage As Double?

	<DataMember(EmitDefaultValue:=False, Name:="TempoP")>
	Public Property TempoPercentage() As Double?
		Get
			Return _TempoPercentage
		End Get
		Set(ByVal value As Double?)
			If Not _TempoPercentage.HasValue OrElse Not _TempoPercentage.Equals(value) Then
				_TempoPercentage = value
				NotifyPropertyChanged("TempoPercentage")
			End If
		End Set
	End Property
	Private _TempoPercentage As Double?

	<DataMember(EmitDefaultValue:=False, Name:="TextureP")>
	Public Property TexturePercentage() As Double?
		Get
			Return _TexturePercentage
		End Get
		Set(ByVal value As Double?)
			If Not _TexturePercentage.HasValue OrElse Not _TexturePercentage.Equals(value) Then
				_TexturePercentage = value
				NotifyPropertyChanged("TexturePercentage")
			End If
		End Set
	End Property
	Private _TexturePercentage As Double?

	<DataMember(EmitDefaultValue:=False, Name:="MoodP")>
	Public Property MoodPercentage() As Double?
		Get
			Return _MoodPercentage
		End Get
		Set(ByVal value As Double?)
			If Not _MoodPercentage.HasValue OrElse Not _MoodPercentage.Equals(value) Then
				_MoodPercentage = value
				NotifyPropertyChanged("MoodPercentage")
			End If
		End Set
	End Property
	Private _MoodPercentage As Double?

	<DataMember(EmitDefaultValue:=False, Name:="BurnoutP")>
	Public Property BurnoutPercentage() As Double?
		Get
			Return _BurnoutPercentage
		End Get
		Set(ByVal value As Double?)
			If Not _BurnoutPercentage.HasValue OrElse Not _BurnoutPercentage.Equals(value) Then
				_BurnoutPercentage = value
				NotifyPropertyChanged("BurnoutPercentage")
			End If
		End Set
	End Property
	Private _BurnoutPercentage As Double?
End Class
