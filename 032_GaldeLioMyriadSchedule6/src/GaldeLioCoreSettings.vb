Imports GaldeLio.Common6
Imports Microsoft.Web.WebView2.Core

''' <summary>
''' The GarnoBex web sign-in's addresses as the setup wizard reads them: the station logo page the
''' sign-in lands on once the account is linked (set in the registry beside the API server's).
''' </summary>
Friend NotInheritable Class GaldeLioCoreSettings

    Public Shared ReadOnly Property SimpleLogoUrl As String
        Get
            Return BRRegistry.ReadString(BRRegistry.HiveConstants.HKEY_LOCAL_MACHINE, "SOFTWARE\GaldeLio\GaldeLio", "SimpleLogoUrl", "https://my.stationcloud.example/simplelogo")
        End Get
    End Property

End Class

''' <summary>The sign-in's cookies.</summary>
Friend Module WebViewCookieExtensions

    ''' <summary>
    ''' Sets the sign-in site's stay-logged-on cookie, so that the session it starts lasts for the
    ''' given time.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Friend Sub SetStayLoggedOnCookie(cookieManager As CoreWebView2CookieManager, duration As TimeSpan)
        Dim cookie = cookieManager.CreateCookie("StayLoggedOn", "true", New Uri(BroadcastDotRadio.ApiServerBaseUrl).Host, "/")
        cookie.Expires = DateTime.Now.Add(duration)
        cookieManager.AddOrUpdateCookie(cookie)
    End Sub

End Module
