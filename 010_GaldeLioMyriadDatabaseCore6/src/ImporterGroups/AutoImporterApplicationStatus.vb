' Holds a snapshot of the auto-importer application's status: when the application started, plus
' one entry per importer group with its state, timing and progress. The constructors pass an
' exception, and optionally a failure message, to ApplicationStatusBase.
Imports System.ComponentModel.DataAnnotations
Imports GaldeLio.Common6
Namespace ImporterGroups
Public Class AutoImporterApplicationStatus
    Inherits ApplicationStatusBase
    Public Property Groups As New List(Of AutoImporterGroupStatus)
    Public Property ApplicationStartTimeUtc As Date

    Public Sub New()
    End Sub
    Public Sub New(ex As Exception)
        MyBase.New(ex)
    End Sub
    Public Sub New(failMessage As String, ex As Exception)
        MyBase.New(failMessage, ex)
    End Sub
    Public Class AutoImporterGroupStatus
        Public Property GroupName As String
        Public Property Reference As Integer
        ''' <summary>
        ''' JSON writes the status as its enum member name, not its number, and validation accepts
        ''' only defined ImporterGroup.StatusEnum values.
        ''' </summary>
        <EnumDataType(GetType(ImporterGroup.StatusEnum))>
        <Newtonsoft.Json.JsonConverter(GetType(Newtonsoft.Json.Converters.StringEnumConverter))>
        Public Property Status As ImporterGroup.StatusEnum
        Public Property IsEnabled As Boolean
        Public Property TimeToNextCheck As String
        Public Property LastImportDateUtc As String
        Public Property LastImportedMediaId As Integer
        Public Property LastCheckedDateUtc As Date
        Public Property CheckingInProgress As Boolean

        Public Property Progress As ProgressClass
    End Class
End Class

End Namespace
