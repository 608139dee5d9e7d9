' Builds a most-played report from the play log. It counts plays per media item for one station
' between the report's run dates, keeps the top N by count, and turns the category and optional
' attribute numbers into descriptions using the station's attributes. DoCreateReportWorkAsync
' fills the results list with MostPlayedReportItem rows. GetPrintColumns and GetPrintRowValues
' then lay those rows out for printing. Both read Params, so it must be set before either is
' called.
Imports System.Text

Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.Localisation

Namespace Reports.PlayLog
	Public Class MostPlayedReport
		Inherits ReportBase

		Public MyriadDatabase As MyriadDatabase

		''' <summary>
		''' Shapes both the SQL query and the printed layout, so the same instance must be in place
		''' for creating and for printing.
		''' </summary>
		Public Params As MostPlayedReportParams

		Public Class MostPlayedReportParams
			Public MaxNumberOfItems As Integer
			Public StationId As Integer
			Public ItemType As MyriadCore6.MyriadItemTypes
			''' <summary>
			''' A filter on a specific attribute applies only when both AttributeType and
			''' AttributeNumber are set.
			''' </summary>
			Public AttributeType As AttributeTypeInfo.AttributesTypeEnum?
			Public AttributeNumber As Integer?
			''' <summary>
			''' Nothing applies no on-air filter. True keeps rows with OnAirMode&lt;&gt;0 and False
			''' keeps rows with OnAirMode=0.
			''' </summary>
			Public Property IsOnAir As Boolean?
		End Class

		Public Class MostPlayedReportItem
			Inherits ReportItem

			Public Property Position As Integer
			Public Property MediaId As Integer
			Public Property PlayCount As Integer
			Public Property StationId As Integer
			Public Property StationName As String
			Public Property ItemTitle As String
			Public Property ArtistName As String
			Public Property CategoryName As String
			Public Property AttributeName As String
		End Class


		Public Overrides ReadOnly Property UsesRunDates As Boolean
			Get
				Return True
			End Get
		End Property

		Public Overrides ReadOnly Property StationId As Integer
			Get
				' Returns -1 while no parameters have been assigned.
				Return If(Params Is Nothing, -1, Params.StationId)
			End Get
		End Property


		''' <summary>
		''' Matches the Reference given to each row, which is the media id.
		''' </summary>
		Private _ReferenceType As ReferenceTypeEnum = ReferenceTypeEnum.MediaId
		Public Overrides ReadOnly Property ReferenceType As ReferenceTypeEnum
			Get
				Return _ReferenceType
			End Get
		End Property


		Public Overrides Function GetPrintColumns() As List(Of DynamicGridPaginator.ColumnDef)

			Dim columns As New List(Of DynamicGridPaginator.ColumnDef)

			columns.Add(
						New DynamicGridPaginator.ColumnDef() With {
							.Caption = "#",
							.Width = New System.Windows.GridLength(40,
														 System.Windows.GridUnitType.Pixel)})
			columns.Add(
						New DynamicGridPaginator.ColumnDef() With {
							.Caption = My.Resources.MediaResources.MediaIdText,
							.Width = New System.Windows.GridLength(80,
														 System.Windows.GridUnitType.Pixel)})
			columns.Add(
						New DynamicGridPaginator.ColumnDef() With {
							.Caption = My.Resources.DatabaseResources.PlaysText,
							.Width = New System.Windows.GridLength(70,
														 System.Windows.GridUnitType.Pixel),
							.Alignment = System.Windows.TextAlignment.Right})

			columns.Add(
						New DynamicGridPaginator.ColumnDef() With {
							.Caption = My.Resources.GeneralMediaResources.TitleText,
							.Width = New System.Windows.GridLength(1,
														 System.Windows.GridUnitType.Star)})
			columns.Add(
						New DynamicGridPaginator.ColumnDef() With {
							.Caption = My.Resources.GeneralMediaResources.ArtistNameText,
							.Width = New System.Windows.GridLength(1,
														 System.Windows.GridUnitType.Star)})

			columns.Add(
						New DynamicGridPaginator.ColumnDef() With {
							.Caption = My.Resources.GeneralResources.CategoryText,
							.Width = New System.Windows.GridLength(200,
														 System.Windows.GridUnitType.Pixel)})
			' This is the same test used in GetPrintRowValues, so header and row cell counts stay
			' equal. If AttributeType is set without AttributeNumber, the column still appears but
			' its cells stay empty because no attribute lookup runs.
			If Params.AttributeType IsNot Nothing AndAlso Params.AttributeType <> AttributeTypeInfo.AttributesTypeEnum.Category Then
				columns.Add(
							New DynamicGridPaginator.ColumnDef() With {
								.Caption = EnumFunctions.EnumDescription(Params.AttributeType.Value),
								.Width = New System.Windows.GridLength(200,
															 System.Windows.GridUnitType.Pixel)})
			End If
			Return columns
		End Function

		Public Overrides Function GetPrintRowValues(results As ObjectModel.ObservableCollection(Of ReportItem)) As List(Of List(Of String))

			If results Is Nothing Then
				Return Nothing
			End If

			Dim rowValues As New List(Of List(Of String))
			For Each r In results
				Dim item = TryCast(r, MostPlayedReportItem)
				If item IsNot Nothing Then


					' The integers are converted to strings as the list is built. Their order must
					' follow the columns from GetPrintColumns.
					Dim values As New List(Of String) From {
						item.Position,
						item.MediaId,
						item.PlayCount,
						item.ItemTitle,
						item.ArtistName,
						item.CategoryName}
					If Params.AttributeType IsNot Nothing AndAlso Params.AttributeType <> AttributeTypeInfo.AttributesTypeEnum.Category Then
						values.Add(item.AttributeName)
					End If
					rowValues.Add(values)
				End If
			Next

			Return rowValues
		End Function

		Protected Overrides Async Function DoCreateReportWorkAsync(results As IList(Of ReportItem), progress As Common6.ProgressClass, props As Dictionary(Of String,
																		 String), metrics As Dictionary(Of String, Double), ct As Threading.CancellationToken) As Task(Of Boolean)

			' Returning Nothing from this Task(Of Boolean) yields False.
			If MyriadDatabase Is Nothing Then
				Return Nothing
			End If

			If Params Is Nothing Then
				Return Nothing
			End If
			' Attributes are read for the station id this call returns, which is used as
			' @AttributesStationId. Play logs are still filtered by Params.StationId.
			Dim attributesStationId = MyriadDatabase.GetStationAttributesId(Params.StationId)
			Dim attributes = MyriadDatabase.GetAllStationAttributes(attributesStationId, False).Where(
						Function(attribute)
							Return attribute.ItemType = Params.ItemType
						End Function).ToList

			' Maps category number to attribute. Duplicate attribute numbers would make
			' ToDictionary throw here, before the Try, so that error is not converted to False.
			Dim Categories = attributes.Where(
						Function(s)
							Return s.AttributeType = AttributeTypeInfo.AttributesTypeEnum.Category
						End Function).Select(
						Function(s)
							Return s
						End Function).ToDictionary(Function(attribute) attribute.AttributeNumber, Function(attribute) attribute)

			Dim hasSpecificAttribute As Boolean = False
			Dim specificAttributes As Dictionary(Of Integer, StationAttribute) = Nothing
			' The specific-attribute dictionary is built only on this path and is read later only
			' when hasSpecificAttribute is True.
			If Params.AttributeType IsNot Nothing AndAlso Params.AttributeNumber IsNot Nothing Then
				hasSpecificAttribute = True
				specificAttributes = attributes.Where(
							Function(s)
								Return s.AttributeType = Params.AttributeType.Value
							End Function).Select(
							Function(s)
								Return s
							End Function).ToDictionary(Function(attribute) attribute.AttributeNumber, Function(attribute) attribute)
			End If

			Try
				Using dbCon = Await MyriadDatabase.GetNewDbConnectionAsync(ct)
					If ct.IsCancellationRequested Then
						Return Nothing
					End If
					Dim sql As New StringBuilder

					' TOP together with ORDER BY PlayCount DESC returns the N most-played items.
					' PlayCount counts the non-null Reference values per group.
					sql.AppendLine("SELECT TOP (@MaxNumberOfItems) PlayLogs.MediaId,PlayLogs.StationID, COUNT(PlayLogs.Reference) AS PlayCount, ItemTitles.ItemTitle, Artists.ArtistName,CategoryAttributes.AttributeNumber as CategoryNumber ")
					If hasSpecificAttribute Then
						sql.AppendLine(",MediaAttributes.AttributeNumber ")
					End If
					sql.AppendLine("FROM PlayLogs")
					If hasSpecificAttribute Then
						' This is an inner join, so media without the requested attribute value
						' drop out of the counts entirely.
						sql.AppendLine("JOIN " & vbTab & " MediaAttributes ON PlayLogs.MediaId = MediaAttributes.MediaId And MediaAttributes.StationId=@AttributesStationId AND MediaAttributes.AttributeType=@AttributeType AND MediaAttributes.AttributeNumber=@AttributeNumber ")
					End If
					' This is a left join, so items with no matching category row are kept. Their
					' CategoryNumber is NULL and is later read as 0.
					sql.AppendLine("LEFT OUTER JOIN " & vbTab & " MediaAttributes as CategoryAttributes ON PlayLogs.MediaId = CategoryAttributes.MediaId And CategoryAttributes.StationId=@AttributesStationId AND CategoryAttributes.AttributeType=1 AND CategoryAttributes.AttributeIndex=1 ")

					sql.AppendLine("LEFT OUTER JOIN      Artists ON PlayLogs.FirstArtistId = Artists.ArtistId  ")
					sql.AppendLine("LEFT OUTER JOIN      ItemTitles ON PlayLogs.ItemTitleId = ItemTitles.ItemTitleId  ")
					' Both run-date bounds are inclusive.
					sql.AppendLine("WHERE StartDateTimeUtc>=@StartDateUtc AND StartDateTimeUtc<=@EndDateUtc ")
					If Params.IsOnAir IsNot Nothing Then
						If Params.IsOnAir Then
							sql.AppendLine("AND OnAirMode<>0 ")
						Else
							sql.AppendLine("AND OnAirMode=0 ")
						End If
					End If
					sql.AppendLine("AND PlayLogs.StationId=@StationId ")

					sql.AppendLine("AND ItemType=@ItemType ")
					' Every non-aggregated selected column has to appear here. The extra attribute
					' column is added under the same condition as in the SELECT.
					sql.AppendLine("GROUP BY PlayLogs.MediaId,PlayLogs.StationId,ItemTitle,ArtistName,PlayLogs.ItemType,CategoryAttributes.AttributeNumber ")
					If hasSpecificAttribute Then
						sql.AppendLine(",MediaAttributes.AttributeNumber ")
					End If
					sql.AppendLine("ORDER BY PlayCount DESC")

					Using cmd As New SqlClient.SqlCommand(sql.ToString, dbCon)
						' @AttributeType and @AttributeNumber are added only when the query text
						' refers to them.
						cmd.Parameters.AddWithValue("@MaxNumberOfItems", Params.MaxNumberOfItems)
						cmd.Parameters.AddWithValue("@StartDateUtc", StartDateUtc)
						cmd.Parameters.AddWithValue("@EndDateUtc", EndDateUtc)
						cmd.Parameters.AddWithValue("@StationId", Params.StationId)
						cmd.Parameters.AddWithValue("@AttributesStationId", attributesStationId)
						cmd.Parameters.AddWithValue("@ItemType", CInt(Params.ItemType))

						If hasSpecificAttribute Then
							cmd.Parameters.AddWithValue("@AttributeType", CInt(Params.AttributeType.Value))
							cmd.Parameters.AddWithValue("@AttributeNumber", Params.AttributeNumber.Value)
						End If



						' Rows arrive in descending play count, so position 1 is the most played.
						' Ties still get distinct positions: counts 12, 9, 9 give positions 1, 2,
						' 3.
						Dim position As Integer = 0
						Using reader = Await cmd.ExecuteReaderAsync(ct)
							While Await reader.ReadAsync(ct)
								Dim mediaId = (Common6.DatabaseMethods.SafeItem(Of Integer)(reader, "MediaId", 0))
								position += 1
								Dim item As New MostPlayedReportItem With {
										.Position = position,
										.Reference = CType(mediaId, Object),
										.MediaId = mediaId,
										.StationId = (Common6.DatabaseMethods.SafeItem(Of Integer)(reader, "StationId", 0)),
										.StationName = (Common6.DatabaseMethods.SafeItem(reader, "StationName", "")),
										.PlayCount = (Common6.DatabaseMethods.SafeItem(Of Integer)(reader, "PlayCount", 0)),
										.ItemTitle = Common6.DatabaseMethods.SafeItem(reader, "ItemTitle", ""),
										.ArtistName = Common6.DatabaseMethods.SafeItem(reader, "ArtistName", "")}

								' 0 stands for no category row. The lookup is skipped, and a
								' number missing from Categories also leaves CategoryName unset.
								Dim categoryNumber = (Common6.DatabaseMethods.SafeItem(Of Integer)(reader, "CategoryNumber", 0))


								If categoryNumber > 0 Then
									Dim category As StationAttribute = Nothing
									If Categories.TryGetValue(categoryNumber, category) Then
										item.CategoryName = category.Description
									End If
								End If

								If hasSpecificAttribute Then
									' Resolved against the dictionary built for
									' Params.AttributeType, in the same way as the category.
									Dim attributeNumber = (Common6.DatabaseMethods.SafeItem(Of Integer)(reader, "AttributeNumber", 0))
									If attributeNumber > 0 Then
										Dim categoryInt As StationAttribute = Nothing
										If specificAttributes.TryGetValue(attributeNumber, categoryInt) Then
											item.AttributeName = categoryInt.Description
										End If
									End If
								End If

								' Items are appended as they are read, so rows added before a
								' failure stay in results.
								results.Add(item)
							End While
						End Using
					End Using


				End Using
			Catch ex As TaskCanceledException
				' Cancellation is reported as False rather than rethrown.
				Return False
			Catch ex As Exception
				' Any other failure, whether connecting, running the query or reading, is also
				' reported as False.
				Return False
			End Try
			' True is returned only when every row was read without error.
			Return True
		End Function

	End Class
End Namespace
