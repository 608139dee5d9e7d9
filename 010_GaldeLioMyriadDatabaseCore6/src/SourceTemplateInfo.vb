''' <summary>
''' Describes one news template by name, file and location. TextSource and AudioSource start as
''' "Unknown" and NeedsCopying starts True until a caller changes them.
''' </summary>
Public Class SourceTemplateInfo
    Public Property Name As String
    Public Property Filename As String
    Public Property Location As NewsTemplateLocationTypeEnum
    Public Property TextSource As String = "Unknown"
    Public Property AudioSource As String = "Unknown"
    Public Property NeedsCopying As Boolean = True

    Public Sub New(name As String, filename As String, location As NewsTemplateLocationTypeEnum)
        Me.Name = name
        Me.Filename = filename
        Me.Location = location
    End Sub

End Class
