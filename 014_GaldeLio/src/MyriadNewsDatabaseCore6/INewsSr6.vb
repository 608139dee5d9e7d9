' Declares the asynchronous operations on news sources: listing them, reading configuration
' templates and their settings, adding, writing, deleting, starting, stopping and checking
' sources, and saving database settings. Every call returns a Task of a result wrapper, not a bare
' value.
Imports GaldeLio.Common6
Imports GaldeLio.MyriadNewsDatabaseCore6.Sources
Imports GaldeLio.MyriadDatabaseCore6.News.Database
Imports GaldeLio.MyriadDatabaseCore6

Namespace MyriadNewsDatabaseCore6

	Public Interface INewsSr6

		Function ReadNewsSources(ByVal locationId As Integer?, ByVal silentMode As Boolean) As Task(Of ObjectResult(Of List(Of NewsSource)))

		Function WriteNewsDatabaseSettings(ByVal settings As NewsDatabaseSettings) As Task(Of BooleanResult)

		Function ReadNewsConfigurationFiles() As Task(Of ObjectResult(Of System.Collections.Generic.List(Of GaldeLio.MyriadDatabaseCore6.SourceTemplateInfo)))

		''' <summary>
		''' Takes the same SourceTemplateInfo type that ReadNewsConfigurationFiles lists and that
		''' AddNewsSource also accepts.
		''' </summary>
		Function ReadNewsSourceConfiguration(ByVal template As SourceTemplateInfo) As Task(Of ObjectResult(Of NewsSourceConfiguration))

		''' <summary>
		''' Delete, start, stop and check all identify a source by its Integer reference.
		''' </summary>
		Function DeleteNewsSource(ByVal reference As Integer, ByVal deleteConfigFile As Boolean, ByVal configFile As String) As Task(Of BooleanResult)

		Function WriteNewsSource(ByVal source As NewsSource) As Task(Of IntegerResult)

		Function StartNewsSource(ByVal reference As Integer) As Task(Of BooleanResult)

		Function StopNewsSource(ByVal reference As Integer) As Task(Of BooleanResult)

		Function CheckNewsSourceForStories(ByVal reference As Integer) As Task(Of BooleanResult)

		Function AddNewsSource(ByVal template As SourceTemplateInfo, ByVal source As NewsSource) As Task(Of IntegerResult)

	End Interface

End Namespace
