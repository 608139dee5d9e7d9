''' <summary>
''' Exposes one shared read-only integer flags value, fixed when the class initializes.
''' </summary>
Friend Class SmxSourceResolverFlags
	Public Shared ReadOnly Property Flags As Integer = 65553
End Class
