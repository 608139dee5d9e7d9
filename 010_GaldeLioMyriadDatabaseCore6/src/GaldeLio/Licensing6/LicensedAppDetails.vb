' Holds three values describing a licensed application: a title, a product id and an assembly
' name. Each setter writes its field only when the new value differs from the stored one. The
' class raises no change notification.
Imports GaldeLio.MyriadDatabaseCore6
Namespace Global.GaldeLio.Licensing6
    Public Class LicensedAppDetails

        Private _ApplicationTitle As String

        Public Property ApplicationTitle() As String
            Get
                Return _ApplicationTitle
            End Get
            Set(value As String)
                ' The Nothing check avoids calling Equals on a null field; assigning Nothing over
                ' a value still stores it, because Equals(Nothing) is False.
                If _ApplicationTitle Is Nothing OrElse Not _ApplicationTitle.Equals(value) Then
                    _ApplicationTitle = value
                End If
            End Set
        End Property


        Private _AppProductId As Integer

        Public Property AppProductId() As Integer
            Get
                Return _AppProductId
            End Get
            Set(value As Integer)
                ' Until it is set, the id is Integer's default of 0.
                If Not _AppProductId.Equals(value) Then
                    _AppProductId = value
                End If
            End Set
        End Property


        Private _AppAssemblyName As String

        Public Property AppAssemblyName() As String
            Get
                Return _AppAssemblyName
            End Get
            Set(value As String)
                If _AppAssemblyName Is Nothing OrElse Not _AppAssemblyName.Equals(value) Then
                    _AppAssemblyName = value
                End If
            End Set
        End Property
    End Class
End Namespace
