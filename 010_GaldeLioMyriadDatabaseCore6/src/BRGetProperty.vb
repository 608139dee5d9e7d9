Imports System.Reflection

''' <summary>
''' Finds an object's public instance property by name, in any case.
''' </summary>
Friend NotInheritable Class BRGetProperty

    ''' <summary>
    ''' The property named, matched exactly first and then in any case; Nothing when the object has
    ''' none of that name.
    ''' </summary>
    Public Shared Function GetPropertyEx(target As Object, propertyName As String) As PropertyInfo
        If target Is Nothing OrElse String.IsNullOrWhiteSpace(propertyName) Then Return Nothing
        Dim flags As BindingFlags = BindingFlags.Public Or BindingFlags.Instance
        Dim properties = target.GetType.GetProperties(flags).Where(Function(p) p.GetIndexParameters.Length = 0).ToList
        Return If(properties.FirstOrDefault(Function(p) p.Name = propertyName),
                  properties.FirstOrDefault(Function(p) String.Equals(p.Name, propertyName, StringComparison.OrdinalIgnoreCase)))
    End Function

End Class
