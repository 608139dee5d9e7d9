' Carries a features code and a license type, together with two more strings, Features and
' LicenseTypeInfo, that neither constructor sets. Each setter writes only when the value differs,
' comparing by Equals.
Imports GaldeLio.MyriadDatabaseCore6
Namespace Global.GaldeLio.Licensing6
    Public Class RequestFeaturesEventArgs
        Private _FeaturesCode As String

        Public Property FeaturesCode() As String
            Get
                Return _FeaturesCode
            End Get
            Set(value As String)
                ' A Nothing field is assigned directly, which avoids calling Equals on a null
                ' reference.
                If _FeaturesCode Is Nothing OrElse Not _FeaturesCode.Equals(value) Then
                    _FeaturesCode = value
                End If
            End Set
        End Property


        Private _LicenseType As LicenseTypeEnum

        Public Property LicenseType() As LicenseTypeEnum
            Get
                Return _LicenseType
            End Get
            Set(value As LicenseTypeEnum)
                ' Until it is assigned, the field holds the enum's zero value.
                If Not _LicenseType.Equals(value) Then
                    _LicenseType = value
                End If
            End Set
        End Property


        Private _Features As String

        Public Property Features() As String
            Get
                Return _Features
            End Get
            Set(value As String)
                If _Features Is Nothing OrElse Not _Features.Equals(value) Then
                    _Features = value
                End If
            End Set
        End Property


        Private _LicenseTypeInfo As String

        Public Property LicenseTypeInfo() As String
            Get
                Return _LicenseTypeInfo
            End Get
            Set(value As String)
                If _LicenseTypeInfo Is Nothing OrElse Not _LicenseTypeInfo.Equals(value) Then
                    _LicenseTypeInfo = value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Leaves every string as Nothing and LicenseType at its zero value.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Goes through the property setters, not the fields, so the same compare-then-assign rules
        ''' apply; Features and LicenseTypeInfo stay Nothing.
        ''' </summary>
        Public Sub New(ByVal featuresCode As String, licenseType As LicenseTypeEnum)
            Me.FeaturesCode = featuresCode
            Me.LicenseType = licenseType
        End Sub
    End Class
End Namespace
