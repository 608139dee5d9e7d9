''' <summary>
''' Memberless marker attribute that can be applied only to properties.
''' </summary>
<AttributeUsage(AttributeTargets.Property)>
Public Class ViewTileLayoutSetting
    Inherits System.Attribute

End Class
