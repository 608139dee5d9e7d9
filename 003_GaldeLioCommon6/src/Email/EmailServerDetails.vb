' Holds SMTP server settings and login details and builds network credentials from them. It saves
' these settings to a serverDetails XML element and loads them back. GetXml always writes all
' eight values and SetXml reads the same child names, so the two must be changed together.
Imports System.Net
Imports System.Xml.Linq

Namespace Email
  Public Class EmailServerDetails
    Public Property ServerAddress As String = ""
    ''' <summary>
    ''' An Int16 holds ports only up to 32767. The default of 25 is the standard SMTP port.
    ''' </summary>
    Public Property ServerPort As Int16 = 25
    Public Property UseSsl As Boolean = False
    Public Property UseTLS As Boolean = False
    Public Property RequireLogin As Boolean = False
    Public Property UserName As String = ""
    Public Property Password As String = ""
    Public Property Domain As String = ""

    Public Function GetCredentials() As NetworkCredential
      ' Nothing or an empty Domain fails this comparison, so the credentials are built without a
      ' domain.
      If Domain > "" Then
        Return New NetworkCredential(UserName, Password, Domain)
      Else
        Return New NetworkCredential(UserName, Password)
      End If
    End Function

    Public Sub New()
      MyBase.New
    End Sub

    Public Function GetXml() As XElement
      Dim xServerDetails As New XElement(XName.Get("serverDetails"))
      xServerDetails.Add(XmlFn.ToXElement(Me.ServerAddress, XName.Get("serverAddress")))
      xServerDetails.Add(XmlFn.ToXElement(Me.ServerPort, XName.Get("serverPort")))
      xServerDetails.Add(XmlFn.ToXElement(Me.UseSsl, XName.Get("useSsl")))
      xServerDetails.Add(XmlFn.ToXElement(Me.UseTLS, XName.Get("useTls")))
      xServerDetails.Add(XmlFn.ToXElement(Me.RequireLogin, XName.Get("requireLogin")))
      xServerDetails.Add(XmlFn.ToXElement(Me.UserName, XName.Get("userName")))
      xServerDetails.Add(XmlFn.ToXElement(Me.Password, XName.Get("password")))
      xServerDetails.Add(XmlFn.ToXElement(Me.Domain, XName.Get("domain")))
      Return xServerDetails
    End Function

    Public Function SetXml(xElement As XElement) As Boolean
      ' An absent or childless element returns False and leaves every setting unchanged.
      If xElement Is Nothing OrElse xElement.Nodes.Count = 0 Then Return False
      ServerAddress = XmlFn.ReadSettingFromXml(xElement, "serverAddress", ServerAddress)
      ' Element names here must match those GetXml writes, including the lowercase useTls used for
      ' the UseTLS property.
      ServerPort = XmlFn.ReadSettingFromXml(Of Int16)(xElement, "serverPort", ServerPort)
      UseSsl = XmlFn.ReadSettingFromXml(Of Boolean)(xElement, "useSsl", UseSsl)
      UseTLS = XmlFn.ReadSettingFromXml(Of Boolean)(xElement, "useTls", UseTLS)
      RequireLogin = XmlFn.ReadSettingFromXml(Of Boolean)(xElement, "requireLogin", RequireLogin)
      UserName = XmlFn.ReadSettingFromXml(xElement, "userName", UserName)
      Password = XmlFn.ReadSettingFromXml(xElement, "password", Password)
      Domain = XmlFn.ReadSettingFromXml(xElement, "domain", Domain)
      Return True
    End Function
  End Class
End Namespace
