' Declares the asynchronous research and analysis calls offered over an IConnectionBase
' connection, each wrapping its answer in an ObjectResult. Every call except the media research
' read is scoped to a station id. ReadLogAnalysis takes both the read parameters of
' ReadLogItemsMediaAttributesForHours and the populate parameters of PopulateLogAnalysis.
' PopulateCategoryAnalysisPredictionsAsync likewise takes the prepare parameters of
' PrepareCategoryAnalysisHistory alongside its own.
Imports GaldeLio.MyriadCore6.Connections.RES
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.MyriadLog
Imports GaldeLio.MyriadDatabaseCore6.Research
Imports GaldeLio.MyriadDatabaseCore6.Schedule
Imports GaldeLio.MyriadMediaEngineCore6
Imports GaldeLio.Common6
Imports System.Threading.Tasks

Public Interface IAnalysisSr : Inherits IConnectionBase
    Function ReadResearchForMediaItem(mediaId As Integer, params As ResearchItemParams) As Task(Of ObjectResult(Of MediaItemResearch))
    Function ReadLogItemsMediaAttributesForHours(stationId As Integer, params As ReadLogItemsMediaAttributesParams) As Task(Of ObjectResult(Of List(Of LogItemsMediaAttributes)))
    ''' <summary>
    ''' Takes an existing LogAnalysisResult and returns a list of its nested BucketResult type.
    ''' </summary>
    Function GetLogAnalysisCharacteristicPoints(stationId As Integer, analysis As LogAnalysisResult, params As PopulateLogAnalysisParams) As Task(Of ObjectResult(Of List(Of LogAnalysisResult.BucketResult)))
    Function PopulateLogAnalysis(stationId As Integer, analysis As LogAnalysisResult, populateParams As PopulateLogAnalysisParams) As Task(Of ObjectResult(Of LogAnalysisResult))
    Function ReadLogAnalysis(stationId As Integer, readParams As ReadLogItemsMediaAttributesParams, populateParams As PopulateLogAnalysisParams) As Task(Of ObjectResult(Of LogAnalysisResult))

    Function ReadCategoryAnalysisSummary(stationId As Integer, params As ReadCategoryAnalysisParams) As Task(Of ObjectResult(Of CategoriesAnalysisResults))
    Function PrepareCategoryAnalysisHistory(stationId As Integer, params As PrepareCategoryAnalysisHistoryParams) As Task(Of ObjectResult(Of PrepareCategoryAnalysisHistoryResult))
    Function PopulateCategoryAnalysisPredictionsAsync(stationId As Integer, prepareParams As PrepareCategoryAnalysisHistoryParams, populateParams As PopulateCategoryAnalysisParams) As Task(Of ObjectResult(Of List(Of ItemDayHourCount)))

End Interface
