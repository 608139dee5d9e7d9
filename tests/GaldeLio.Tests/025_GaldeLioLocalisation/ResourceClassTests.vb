Imports System.IO
Imports System.Reflection
Imports System.Resources
Imports Xunit

Public Class ResourceClassTests

    ' Every strongly typed resource class of the suite's assemblies beside the tests must find its
    ' embedded .resources under the name its ResourceManager asks for, and return text for each property.
    <Fact>
    Public Sub EveryResourceClass_ReturnsTextForEachProperty()
        Dim checkedClasses = 0
        Dim failures As New List(Of String)
        For Each dllPath In Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory, "GaldeLio.*.dll")
            If Path.GetFileName(dllPath).StartsWith("GaldeLio.Tests", StringComparison.OrdinalIgnoreCase) Then Continue For
            Dim asm = Assembly.LoadFrom(dllPath)
            Dim types As Type()
            Try
                types = asm.GetTypes()
            Catch ex As ReflectionTypeLoadException
                types = ex.Types.Where(Function(t) t IsNot Nothing).ToArray()
            End Try
            For Each resourceType In types.Where(Function(t) t.Namespace IsNot Nothing AndAlso t.Namespace.EndsWith(".My.Resources"))
                Dim managerProperty = resourceType.GetProperty("ResourceManager", BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic)
                If managerProperty Is Nothing OrElse managerProperty.PropertyType IsNot GetType(ResourceManager) Then Continue For
                checkedClasses += 1
                For Each textProperty In resourceType.GetProperties(BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic).Where(Function(p) p.PropertyType Is GetType(String))
                    Dim text As String = Nothing
                    Try
                        text = CStr(textProperty.GetValue(Nothing))
                    Catch ex As TargetInvocationException
                        failures.Add(resourceType.FullName & "." & textProperty.Name & ": " & ex.InnerException.GetType().Name)
                        Continue For
                    End Try
                    If String.IsNullOrEmpty(text) Then failures.Add(resourceType.FullName & "." & textProperty.Name & ": no text")
                Next
            Next
        Next
        Assert.True(checkedClasses > 0, "no resource class found")
        Assert.True(failures.Count = 0, String.Join(Environment.NewLine, failures.Take(20)))
    End Sub

End Class
