' Holds one e-mail address with an optional display name. It converts to and from an emailAddress
' XML element and builds a MailAddress for sending.
Imports System.Net.Mail
Imports System.Xml.Linq
Namespace Email
  Public Class EmailAddress
    Public Property Address As String
    Public Property DisplayName As String

    Public Sub New()
      MyBase.New
    End Sub

    Public Sub New(address As String)
      MyBase.New
      ' MailAddress splits text that holds a display name and an angle-bracketed address into both
      ' parts. If parsing throws, the raw text is kept as Address and DisplayName stays unset.
      Try
        Dim m As New MailAddress(address)
        Me.Address = m.Address
        Me.DisplayName = m.DisplayName
      Catch ex As Exception
        Me.Address = address
      End Try
    End Sub

    Public Sub New(address As String, displayName As String)
      MyBase.New
      Me.Address = address
      Me.DisplayName = displayName
    End Sub

    Public Function GetXml() As XElement
      Dim xEmail As New XElement(XName.Get("emailAddress"))
      ' Blank parts are left out, because adding Nothing to an XElement adds no child.
      xEmail.Add(If(String.IsNullOrWhiteSpace(Me.DisplayName), Nothing, XmlFn.ToXElement(Me.DisplayName, XName.Get("displayName"))))
      xEmail.Add(If(String.IsNullOrWhiteSpace(Me.Address), Nothing, XmlFn.ToXElement(Me.Address, XName.Get("address"))))
      Return xEmail
    End Function

    Public Function SetXml(xElement As XElement) As Boolean
      ' An absent or childless element returns False and leaves both properties as they were.
      If xElement Is Nothing OrElse xElement.Nodes.Count = 0 Then Return False
      Me.DisplayName = XmlFn.ReadSettingFromXml(xElement, "displayName", Me.DisplayName)
      Me.Address = XmlFn.ReadSettingFromXml(xElement, "address", Me.Address)
      Return True
    End Function

    Public Function GetMailAddress() As MailAddress
      Try
        Return New MailAddress(Me.Address, Me.DisplayName)
      Catch ex As Exception
        ' A malformed or empty Address gives Nothing here, and
        ' EmailAddresses.GetMailAddressCollection skips it.
        Return Nothing
      End Try
    End Function
  End Class
End Namespace
