''' <summary>
''' Memberless marker attribute, allowed once per class, constructor, method or property, and
''' inherited by derived classes.
''' </summary>
<AttributeUsage(AttributeTargets.Class Or AttributeTargets.Constructor Or AttributeTargets.Method Or AttributeTargets.Property, AllowMultiple:=False, Inherited:=True)> _
Public Class NotLocalizableAttribute
    Inherits Attribute
End Class
