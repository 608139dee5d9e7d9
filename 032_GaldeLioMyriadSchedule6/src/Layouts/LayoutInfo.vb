' Describes a saved layout file by its filename, origin type, header and suggested aspect ratio,
' for listing and choosing layouts.
Namespace Layouts
Public Class LayoutInfo
#Region "Constructors"
#End Region
#Region "Public Properties"
  Public Property Filename As String
  Public Property LayoutType As LayoutTypeEnum
  Public Property Header As String
  Public Property SuggestedAspectRatio As MyriadPlayoutCore6.PlayoutCoreShared.ScreenAspectRatioEnum

#End Region
#Region "Overrides"
  Public Overrides Function ToString() As String
    ' For Header Main and Filename a.xml this returns 'Main' (a.xml).
    Return $"'{Header}' ({Filename})"
  End Function
#End Region

  Public Enum LayoutTypeEnum
    Unknown = 0
    Personal = 1
    [Shared] = 2
    Local = 8
  End Enum

End Class

End Namespace
