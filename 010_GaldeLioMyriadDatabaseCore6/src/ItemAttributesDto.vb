''' <summary>
''' Carries five settable integer values with no logic, visible only inside its own assembly.
''' </summary>
Friend Class ItemAttributesDto
    Public Property s As Integer
    Public Property t As Integer
    Public Property i As Integer
    Public Property n As Integer
    Public Property l As Integer
End Class
