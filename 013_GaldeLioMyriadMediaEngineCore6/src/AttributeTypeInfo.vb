Public Class AttributeTypeInfo
    ''' <summary>
    ''' SimpleItemAttribute serialises these numbers as the integer "Type", so existing values must
    ''' not change.
    ''' </summary>
    Public Enum AttributesTypeEnum
        Category = 1
        Type = 2
        Gender = 3
        Era = 4
        Energy = 21
        Tempo = 23
        Texture = 25
        Mood = 27
        Burnout = 29
        Tag = 99
    End Enum

    Public Property AttributeType As AttributesTypeEnum
    Public Property Description As String

    Sub New()

    End Sub

    Sub New(type As AttributesTypeEnum, description As String)

        Me.AttributeType = type
        Me.Description = description
    End Sub
End Class
