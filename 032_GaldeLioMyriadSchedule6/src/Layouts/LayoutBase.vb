' Gives each layout element a short random id and a backslash-joined path under its parent's path,
' and requires subclasses to read and write themselves as XML.
Namespace Layouts
Public MustInherit Class LayoutBase
#Region "Constructors"
  Protected Sub New(parentPath As String)
    Me.ParentPath = parentPath
  End Sub
#End Region
#Region "Public Properties"
  Public ParentPath As String
  Public ReadOnly Property Id As String
    Get
      Return _Id
    End Get
  End Property
  ''' <summary>
  ''' Taken from a fresh GUID on construction and never loaded from XML, so a reloaded element gets
  ''' a new id.
  ''' </summary>
  Dim _Id As String = Guid.NewGuid.ToString.Substring(0, 8)

  Public ReadOnly Property Path As String
    Get
      ' With a Nothing ParentPath the interpolation gives a leading backslash, e.g. "\" followed
      ' by the eight-character id.
      Return $"{ParentPath}\{Id}"
    End Get
  End Property

#End Region
#Region "Public Functions"
  Public MustOverride Function GetXml() As XElement
  Public MustOverride Function SetXml(x As XElement) As Boolean
#End Region

End Class
End Namespace
