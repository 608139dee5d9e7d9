' Describes one problem found while reading a list file, with optional row and column positions.
' ToString joins the file, row, column and description with commas, leaving out any position that
' is null. JSON carries only row, col and des, with nulls omitted, and the file name is kept out
' of both JSON and data-contract serialization.
Imports System.Runtime.Serialization
Imports Newtonsoft.Json

Public Class ParseError

#Region "Methods"

    Public Overrides Function ToString() As String
        Dim l As New List(Of String)

        If Me.ListFile IsNot Nothing Then l.Add($"{ListFile}")
        ' Row and column labels come from localized resource format strings.
        If Me.Row IsNot Nothing Then l.Add(String.Format(My.Resources.DatabaseResources.RowValueText, Me.Row))
        If Me.Column IsNot Nothing Then l.Add(String.Format(My.Resources.DatabaseResources.ColumnValueText, Me.Column))

        ' The description is appended even when null or empty.
        l.Add(Me.Description)

        Return Join(l.ToArray(), ", ")
    End Function
#End Region

#Region "Properties"

    <JsonIgnore, IgnoreDataMember>
    Public Property ListFile As String

    <JsonProperty(PropertyName:="row", NullValueHandling:=NullValueHandling.Ignore)>
    Public Property Row As Integer?

    <JsonProperty(PropertyName:="col", NullValueHandling:=NullValueHandling.Ignore)>
    Public Property Column As Integer?

    <JsonProperty(PropertyName:="des", NullValueHandling:=NullValueHandling.Ignore)>
    Public Property Description As String

#End Region

#Region "Collections"
#End Region

#Region "Events"
#End Region

#Region "Constructors"

    Public Sub New(listFile As String, row As Integer?, col As Integer?, desc As String)
        Me.ListFile = listFile
        Me.Row = row
        Me.Column = col
        Me.Description = desc
    End Sub

#End Region

End Class
