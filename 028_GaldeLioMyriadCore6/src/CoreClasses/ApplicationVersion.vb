' Plain holder for an application's assembly, file and informational version values.
Namespace CoreClasses

    Public Class ApplicationVersion
        Public Property AssemblyVersion As Version
        Public Property FileVersion As String
        Public Property InformationVersion As String

    End Class

End Namespace
