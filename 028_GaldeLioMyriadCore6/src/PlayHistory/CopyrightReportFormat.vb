Imports System.Collections.Generic
Imports System.ComponentModel
Imports GaldeLio.Common6


Namespace PlayHistory


''' <summary>Details of a column for a Copyright Report.</summary>
Public Class CopyrightReportColumn
#Region "Public Properties"
	''' <summary>Identifier for the column, used for DB key and XML parts.</summary>
	Public Property Key() As String
		Get
			Return _Key
		End Get
		Set(ByVal value As String)
			_Key = value
		End Set
	End Property

	''' <summary>Title of the column.</summary>
	Public Property Title() As String
		Get
			Return _Title
		End Get
		Set(ByVal value As String)
			_Title = value
		End Set
	End Property

	''' <summary>Physical/Display position for this column.</summary>
	Public Property Position() As Integer
		Get
			Return _Position
		End Get
		Set(ByVal value As Integer)
			_Position = value
		End Set
	End Property

	''' <summary>Width of this column (new NowPlaying only).</summary>
	Public Property Width() As Integer
		Get
			Return _Width
		End Get
		Set(ByVal value As Integer)
			_Width = value
		End Set
	End Property

	''' <summary>Source of field data (new NowPlaying only).</summary>
	Public Property FieldSource() As String
		Get
			Return _FieldSource
		End Get
		Set(ByVal value As String)
			_FieldSource = value
		End Set
	End Property

	''' <summary>Name of the data to use for matching.</summary>
	Public Property FieldName() As String
		Get
			Return _FieldName
		End Get
		Set(ByVal value As String)
			_FieldName = value
		End Set
	End Property

	''' <summary>Format pattern for the data.</summary>
	Public Property FieldFormat() As String
		Get
			Return _FieldFormat
		End Get
		Set(ByVal value As String)
			_FieldFormat = value
		End Set
	End Property
#End Region


#Region " Private Variables "
	Private _Key As String
	Private _Title As String
	Private _Position As Integer
	Private _Width As Integer
	Private _FieldSource As String
	Private _FieldName As String
	Private _FieldFormat As String
#End Region
End Class

''' <summary>Details of a saved Copyright Report Format.</summary>
Public Class CopyrightReportFormat
	Implements INotifyPropertyChanged

	''' <summary>
	''' [Not persisted] Filename to save within 
	''' </summary>
	Public Property Filename() As String
		Get
			Return _Filename
		End Get
		Set(ByVal value As String)
			If _Filename Is Nothing OrElse Not _Filename.Equals(value) Then
				_Filename = value
				NotifyPropertyChanged("Filename")
			End If
		End Set
	End Property
	Private _Filename As String

	''' <summary>
	''' Storage version
	''' </summary>
	Public Property VersionString() As String
		Get
			Return _VersionString
		End Get
		Set(ByVal value As String)
			If _VersionString Is Nothing OrElse Not _VersionString.Equals(value) Then
				_VersionString = value
				NotifyPropertyChanged("VersionString")
			End If
		End Set
	End Property
	Private _VersionString As String

	''' <summary>Name of the Report Format.</summary>
	Public Property Name() As String
		Get
			Return _Name
		End Get
		Set(ByVal value As String)
			If _Name Is Nothing OrElse Not _Name.Equals(value) Then
				_Name = value
				NotifyPropertyChanged("Name")
			End If
		End Set
	End Property
	Private _Name As String

	''' <summary>The character used as a CSV separator.</summary>
	Public Property CsvExportSeparator() As String
		Get
			Return _CsvExportSeparator
		End Get
		Set(ByVal value As String)
			If _CsvExportSeparator Is Nothing OrElse Not _CsvExportSeparator.Equals(value) Then
				_CsvExportSeparator = value
				NotifyPropertyChanged("CsvExportSeparator")
			End If
		End Set
	End Property
	''' <summary>
	''' Defaults to a comma, so a format with no separator set still exports CSV.
	''' </summary>
	Private _CsvExportSeparator As String = ","

	''' <summary>True if results should be ordered (collated) by User Name.</summary>
	Public Property CollateResults() As Boolean
		Get
			Return _CollateResults
		End Get
		Set(ByVal value As Boolean)
			If Not _CollateResults.Equals(value) Then
				_CollateResults = value
				NotifyPropertyChanged("CollateResults")
			End If
		End Set
	End Property
	Private _CollateResults As Boolean

	''' <summary>True if preview text should be included in the report.</summary>
	Public Property IncludePreview() As Boolean
		Get
			Return _IncludePreview
		End Get
		Set(ByVal value As Boolean)
			If Not _IncludePreview.Equals(value) Then
				_IncludePreview = value
				NotifyPropertyChanged("IncludePreview")
			End If
		End Set
	End Property
	Private _IncludePreview As Boolean

	''' <summary>List of columns in this format.</summary>
	Public Property Columns() As List(Of CopyrightReportColumn)
		Get
			Return _Columns
		End Get
		Set(ByVal value As List(Of CopyrightReportColumn))
			' Compares by reference: assigning the same list instance raises nothing, and neither
			' do changes inside the list. Assigning Nothing is allowed, and the field then stays
			' Nothing until a new list is set.
			If _Columns Is Nothing OrElse Not _Columns.Equals(value) Then
				_Columns = value
				NotifyPropertyChanged("Columns")
			End If
		End Set
	End Property
	''' <summary>
	''' Starts as an empty list, not Nothing, so callers can add columns without creating the list
	''' first.
	''' </summary>
	Private _Columns As New List(Of CopyrightReportColumn)

	''' <summary>New [with no properties set].</summary>
	Public Sub New()
		'Class with public properties, no need for explicity Me.New().
	End Sub

#Region " PropertyChanged "
#Region " Event "
	Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
	Protected Friend Sub NotifyPropertyChanged(ByVal propName As String)
		RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propName))
	End Sub
#End Region
#End Region

End Class
End Namespace
