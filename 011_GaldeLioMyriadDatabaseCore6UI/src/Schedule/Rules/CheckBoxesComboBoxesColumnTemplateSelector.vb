Imports System.Windows
Imports System.Windows.Controls
Imports GaldeLio.MyriadMediaEngineCore6

Namespace Schedule.Rules

  ''' <summary>
  ''' The station rules grid's column for one attribute type: a row whose attribute is of that type
  ''' shows its follow rules as check boxes; other rows leave the cell empty.
  ''' </summary>
  Public Class CheckBoxesComboBoxesColumnTemplateSelector
    Inherits DataTemplateSelector

    Public Property AttributeType As AttributeTypeInfo.AttributesTypeEnum
    Public Property CheckBoxesTemplate As DataTemplate

    Public Overrides Function SelectTemplate(item As Object, container As DependencyObject) As DataTemplate
      Dim details = TryCast(item, AttributeDetails)
      If details?.Attribute IsNot Nothing AndAlso details.Attribute.AttributeType = AttributeType Then Return CheckBoxesTemplate
      Return Nothing
    End Function

  End Class

End Namespace
