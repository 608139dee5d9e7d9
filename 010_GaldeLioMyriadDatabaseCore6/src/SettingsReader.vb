''' <summary>
''' Loads name/value pairs from two chosen columns of a DataTable into a dictionary once, at
''' construction, then answers lookups by name, either as strings or as converted value types, with
''' a caller-supplied default. Changes made to the table afterward are not seen.
''' </summary>
Public Class SettingsReader

    Private _table As System.Data.DataTable
    Private _dictionary As Dictionary(Of String, String)
    Private _nameIndex As Integer, _valueIndex As Integer

    Public Sub New(table As System.Data.DataTable, nameIndex As Integer, valueIndex As Integer)
        If table Is Nothing Then Throw New ArgumentNullException("table")
        _table = table

        If nameIndex < 0 OrElse nameIndex >= table.Columns.Count Then Throw New ArgumentOutOfRangeException("nameIndex")
        If valueIndex < 0 OrElse valueIndex >= table.Columns.Count Then Throw New ArgumentOutOfRangeException("valueIndex")

        _nameIndex = nameIndex
        _valueIndex = valueIndex
        ReadDictionary()
    End Sub

    Private Sub ReadDictionary()
        _dictionary = New Dictionary(Of String, String)
        For Each Row As System.Data.DataRow In _table.Rows
            Dim name = Row(_nameIndex)
            ' Rows with a null or DBNull name are skipped. For duplicate names the first row wins,
            ' DBNull values are stored as Nothing, and lookups are case-sensitive.
            If name IsNot Nothing AndAlso Equals(DBNull.Value, name) = False AndAlso _dictionary.ContainsKey(name) = False Then
                Dim value = Row(_valueIndex)
                _dictionary.Add(name, If(value Is DBNull.Value, Nothing, value))
            End If
        Next
    End Sub

    Public Function GetSetting(itemName As String, defaultValue As String) As String
        Dim s As String = Nothing
        ' An absent name yields the default, but a name present with a null value yields Nothing,
        ' not the default.
        If _dictionary.TryGetValue(itemName, s) = False Then Return defaultValue
        If s Is Nothing OrElse Equals(DBNull.Value, s) = True Then Return Nothing
        Return s.ToString
    End Function

    Public Function GetSetting(Of T As Structure)(itemName As String, defaultValue As T) As T
        Dim s As String = Nothing
        ' An absent name, a null value, or any conversion that throws all yield defaultValue.
        If _dictionary.TryGetValue(itemName, s) = False Then Return defaultValue
        Dim targetType As Type = GetType(T)
        Try
            If s Is Nothing OrElse Equals(DBNull.Value, s) = True Then
                Return defaultValue
            ElseIf targetType.IsEnum Then
                Dim out As T = Nothing
                ' TryParse accepts member names or numeric strings; an unmatched string falls back
                ' to the default.
                If [Enum].TryParse(Of T)(s, out) Then
                    Return out
                End If
                Return defaultValue
            ElseIf targetType Is GetType(TimeSpan) Then
                ' TimeSpan text such as "01:30:00" converts to one hour thirty minutes.
                Return DirectCast(System.ComponentModel.TypeDescriptor.GetConverter(targetType).ConvertFromString(s), T)
            ElseIf targetType Is GetType(System.Windows.Size) Then
                Return DirectCast(System.ComponentModel.TypeDescriptor.GetConverter(targetType).ConvertFromString(s), T)
            ElseIf targetType Is GetType(System.Windows.Media.Color) Then
                Return System.Windows.Media.ColorConverter.ConvertFromString(s)
            ElseIf targetType Is GetType(Guid) Then
                Return System.ComponentModel.TypeDescriptor.GetConverter(targetType).ConvertFromString(s)
            ElseIf targetType Is GetType(Boolean) Then
                Return CObj(s)
            Else
                Return System.ComponentModel.TypeDescriptor.GetConverter(targetType).ConvertFromString(s)
            End If
        Catch ex As Exception
        End Try
        Return defaultValue
    End Function

End Class
