' Provides stateless helpers for media item handling, plus a license provider for the engine. The
' helpers strip chevron-bracketed markup from text, sort item and attribute types into groups, and
' turn enum values into display text. Advert values get their text from resource strings; every
' other value uses its enum description, with "s" added for plurals. One async helper moves a
' progress item towards a target in small timed steps. The license class hands fixed parameters
' and a per-user file path to its base provider when constructed.
Imports GaldeLio.Common6
Imports GaldeLio.MyriadCore6
Imports GaldeLio.Licensing6

Public Module MediaEngineCoreMethods

    Public Function RemoveTextInChevrons(ByVal str As String) As String

        ' Null, empty and whitespace-only input comes back unchanged rather than as an empty
        ' string.
        If String.IsNullOrWhiteSpace(str) Then
            Return str
        End If

        ' Each run from "<" to the next ">" is removed; the trailing lazy group always matches
        ' nothing, so text after a tag stays. For example, "a <b>x</b>  y" becomes "a x  y" and
        ' then "a x y".
        Const pattern As String = "<\s*[^>]*>(.*?)"
        str = Text.RegularExpressions.Regex.Replace(If(str, ""), pattern, "")
        ' Removing tags can leave double spaces or line breaks, so every whitespace run collapses
        ' to one space before the final trim.
        str = Text.RegularExpressions.Regex.Replace(str, "\s+", " ")
        Return str.Trim
    End Function

    Public Function IsItemTypeCategorisable(ByVal itemType As MediaItemTypes) As Boolean
        Select Case itemType
            Case MediaItemTypes.TrackAudio, MediaItemTypes.Advert, MediaItemTypes.VoiceTrack, MediaItemTypes.TalkingBook
                Return True
            Case Else
                Return False
        End Select
    End Function

    Public Function IsAttributeSortable(ByVal attributeType As AttributeTypeInfo.AttributesTypeEnum) As Boolean
        Select Case attributeType
            ' These are the same five types that IsCharacteristicAttribute accepts, so for every
            ' value the two functions give opposite answers.
            Case AttributeTypeInfo.AttributesTypeEnum.Energy, AttributeTypeInfo.AttributesTypeEnum.Tempo, AttributeTypeInfo.AttributesTypeEnum.Texture, AttributeTypeInfo.AttributesTypeEnum.Mood, AttributeTypeInfo.AttributesTypeEnum.Burnout
                Return False
            Case Else
                Return True
        End Select
    End Function

    Public Function IsCharacteristicAttribute(ByVal attributeType As AttributeTypeInfo.AttributesTypeEnum) As Boolean
        Select Case attributeType
            Case AttributeTypeInfo.AttributesTypeEnum.Energy, AttributeTypeInfo.AttributesTypeEnum.Tempo, AttributeTypeInfo.AttributesTypeEnum.Texture, AttributeTypeInfo.AttributesTypeEnum.Mood, AttributeTypeInfo.AttributesTypeEnum.Burnout
                Return True
            Case Else
                Return False
        End Select
    End Function

    Public Function MyriadItemTypeEnumDescription(ByVal value As MyriadItemTypes) As Object
        If value = MyriadItemTypes.AudioAdvert Then
            Return My.Resources.ItemTypeResources.AdvertText
        ElseIf value = MyriadItemTypes.SplitAdvert Then
            Return My.Resources.ItemTypeResources.SplitAdvertText
        Else
            Return EnumFunctions.EnumDescription(value)
        End If
    End Function

    Public Function MyriadItemTypePluralEnumDescription(ByVal value As MyriadItemTypes) As Object
        If value = MyriadItemTypes.AudioAdvert Then
            Return My.Resources.ItemTypeResources.AdvertsText
        ElseIf value = MyriadItemTypes.SplitAdvert Then
            Return My.Resources.ItemTypeResources.SplitAdvertsText
        Else
            ' The plural is formed by appending "s" to the singular description; only the two
            ' advert types use resource text instead.
            Return EnumFunctions.EnumDescription(value) & "s" ' Compute plural
        End If
    End Function

    Public Function MediaItemTypeEnumDescription(ByVal value As MediaItemTypes) As Object
        If value = MediaItemTypes.Advert Then
            Return My.Resources.ItemTypeResources.AdvertText
        Else
            Return EnumFunctions.EnumDescription(value)
        End If
    End Function

    ''' <summary>
    ''' As an extension, this can be called as value.MediaItemTypePluralEnumDescription().
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Function MediaItemTypePluralEnumDescription(ByVal value As MediaItemTypes) As Object
        If value = MediaItemTypes.Advert Then
            Return My.Resources.ItemTypeResources.AdvertsText
        Else
            Return EnumFunctions.EnumDescription(value) & "s" ' Compute plural
        End If
    End Function

    Public Async Function DoFakeProgressAsync(ByVal progressItem As ProgressItem, ByVal maxValue As Double, ByVal ct As Threading.CancellationToken) As Task(Of Boolean)

        ' Yield to avoid blocking as we desire to lie about our progress (i.e. fake it) rather than immediately reporting complete
        Await Task.Yield()

        ' Returns True at once, after the yield, if Progress already meets maxValue.
        Do Until progressItem.Progress >= maxValue
            ' Cancellation is checked before each step, so at most one more delay runs after it is
            ' requested, and the result is then False.
            If ct.IsCancellationRequested Then
                Return False
            End If
            ' The delay in milliseconds grows with progress, so later steps come more slowly: at 0
            ' it is 0 ms, at 0.5 it is 1 ms, and at 50 it is 75 ms per half-unit step.
            Await Task.Delay(CInt(progressItem.Progress * 1.5))
            progressItem.Progress += 0.5
        Loop

        Return True
    End Function

End Module

Public Class MediaEngineLicenseProvider
    Inherits EncryptedLicenseProvider

    ''' <summary>
    ''' Holds the product name, RSA key values, signatures and text encoding that the base provider
    ''' receives with each new instance.
    ''' </summary>
    Private Const LICENSE_PARAMETERS As String = "<EncryptedLicenseParameters>  <ProductName>GaldeLio.MyriadMediaEngineCore6</ProductName>  <RSAKeyValue>    <Modulus>l9GeYU2n9b3sK+AQ/W5SLpIdNVrHJhUyuo0Ri3qamcrQZXdAQnypX5/EZI5Ac5zn3z45Vp6uiNWG7hw68JCcM22hSIr4RTERX5uNYDICpsFMuaFAX2g00t2q0Lzb515xdXVguNek1aLb0g+tS7ju/jO8A/d1BysPAuj9eyYfKq0=</Modulus>    <Exponent>AQAB</Exponent>  </RSAKeyValue>  <DesignSignature>b/c9r5iGgz9Velm4mrJF+JDTQ21ebpqzZYYLlvsXJnpTC5L9GoymhYNgfZEAid24r4a1VXlsDFEoUNO3GK4YDFoN3o+wgtGz2MuUZcX1leTuNS69Kf2XELMX08GIzK2Z/uGlUSbg3sxz1S0mRP/+9VWOGbakNcjItOTcfHgaDA8=</DesignSignature>  <RuntimeSignature>gVjbi8cJkkt5I+HvKPdNNxpxvuC4sdfAoOEUgCP2BHHVT0P8tvYoqensdfycWQsgnSvBKRi9jptXyjM83CXkogOA+dsyik9er6Kl/WUFsOaOSxs8klcnZXrt9DR644DoaQjMLWeNoJuGVAh9Jemrj2RkmMuYLdgqIs7zTX0KOJg=</RuntimeSignature>  <KeyStrength>7</KeyStrength>  <TextEncoding>Base32</TextEncoding></EncryptedLicenseParameters>"

    ' Use %LocalAppData% rather than %CommonAppData% to avoid requiring elevation for write access
    Private Shared _LicenseFile As String = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\GaldeLio\DeveloperLicenses\GaldeLio.MyriadMediaEngineCore6.lic"

    ''' <summary>
    ''' Every instance uses the same parameters and the current user's license file path.
    ''' </summary>
    Public Sub New()
        MyBase.New(LICENSE_PARAMETERS, _LicenseFile)
    End Sub

End Class
