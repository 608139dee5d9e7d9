Imports Newtonsoft.Json

Namespace SmartInfo.Traffic.NationalHighways
    ''' <summary>
    ''' This is used to define the confidentiality of the information.
    ''' </summary>
    Public Enum NHConfidentialityValueEnum
        ''' <summary>
        ''' This is used to say that the information is internal use.
        ''' </summary>
        <JsonProperty("internalUse")> InternalUse = 0

        ''' <summary>
        ''' This is used to say that the information is unrestricted.
        ''' </summary>
        <JsonProperty("noRestriction")> NoRestriction = 1

        ''' <summary>
        ''' This is used to say that the information is authority related.
        ''' </summary>
        <JsonProperty("restrictedToAuthorities")> RestrictedToAuthorities = 2

        ''' <summary>
        ''' This is used to say that the information is restricted to authorities and/or traffic operators.
        ''' </summary>
        <JsonProperty("restrictedToAuthoritiesAndTrafficOperators")> RestrictedToAuthoritiesAndTrafficOperators = 3
    End Enum
End Namespace
