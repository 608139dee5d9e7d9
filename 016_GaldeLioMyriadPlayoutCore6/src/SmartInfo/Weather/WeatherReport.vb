' Holds one downloaded weather forecast: issue time, headline and titled paragraphs. It is marked
' for data-contract serialization and raises PropertyChanged for bindings. Each setter stores the
' value and notifies only when it counts as a change.
Imports System.ComponentModel
Imports System.Runtime.Serialization

Namespace SmartInfo.Weather
	<DataContract>
	Public Class WeatherReport
		Implements INotifyPropertyChanged

#Region "INotifyPropertyChanged Members"

		Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

		Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)

			RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
		End Sub

#End Region

		Private _WeatherLastUpdated As DateTime
        ''' <summary>
        ''' Notifies only when the new time differs from the stored one. Setting the same time twice
        ''' raises one event.
        ''' </summary>
        <DataMember(EmitDefaultValue:=False)> Public Property WeatherLastUpdated As DateTime
            Get
                Return _WeatherLastUpdated
            End Get
            Set(ByVal value As DateTime)
                If Not _WeatherLastUpdated.Equals(value) Then
                    _WeatherLastUpdated = value
                    NotifyPropertyChanged("WeatherLastUpdated")

                End If

            End Set
        End Property

        Private _WeatherHeadline As String
		<DataMember(EmitDefaultValue:=False)> Public Property WeatherHeadline As String
			Get
				Return _WeatherHeadline
			End Get
			Set(ByVal value As String)
				' While the stored headline is Nothing, any assignment raises the event, including
				' another Nothing. After that, only a different string raises it.
				If _WeatherHeadline Is Nothing OrElse Not _WeatherHeadline.Equals(value) Then
					_WeatherHeadline = value
					NotifyPropertyChanged("WeatherHeadline")

				End If

			End Set
		End Property

		Private _WeatherParagraphs As Collections.ObjectModel.ObservableCollection(Of WeatherParagraph)
		<DataMember(EmitDefaultValue:=False)> Public Property WeatherParagraphs As Collections.ObjectModel.ObservableCollection(Of WeatherParagraph)
			Get
				Return _WeatherParagraphs
			End Get
			Set(ByVal value As Collections.ObjectModel.ObservableCollection(Of WeatherParagraph))
				' ObservableCollection does not override Equals, so this compares references.
				' Assigning a new collection with the same items still notifies, while changes
				' made inside the existing collection raise nothing here.
				If _WeatherParagraphs Is Nothing OrElse Not _WeatherParagraphs.Equals(value) Then
					_WeatherParagraphs = value
					NotifyPropertyChanged("WeatherParagraphs")

				End If

			End Set
		End Property

        ''' <summary>
        ''' Value type, so a paragraph read from the collection is a copy. Changing its Title or
        ''' Value does not alter the stored item.
        ''' </summary>
        <DataContract>
        Public Structure WeatherParagraph
            Private _Title As String
			<DataMember(EmitDefaultValue:=False)> Public Property Title As String
				Get
					Return _Title
				End Get
				Set(ByVal value As String)
					_Title = value
				End Set
			End Property

			Private _Value As String
			<DataMember(EmitDefaultValue:=False)> Public Property Value As String
				Get
					Return _Value
				End Get
				Set(ByVal value As String)
					_Value = value
				End Set
			End Property

		End Structure

	End Class
End Namespace
