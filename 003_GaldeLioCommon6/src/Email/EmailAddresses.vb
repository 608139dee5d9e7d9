' An observable list of EmailAddress entries. It writes and reads them as an emailAddresses
' element and gathers them into a MailAddressCollection for sending.
Imports System.Collections.ObjectModel
Imports System.Net.Mail
Imports System.Xml.Linq

Namespace Email
  Public Class EmailAddresses
    Inherits ObservableCollection(Of EmailAddress)

    Public Sub New()
      MyBase.New
    End Sub

    Public Function GetXml() As XElement
      Dim xGroups As New XElement(XName.Get("emailAddresses"))
      xGroups.Add(From item In Items Select xItem = item.GetXml)
      Return xGroups
    End Function

    Public Function SetXml(xElement As XElement) As Boolean
      If xElement Is Nothing OrElse xElement.Nodes.Count = 0 Then Return False
      ' Only direct emailAddress children are read. Loaded entries are appended after any existing
      ' ones, and adding through Items raises no CollectionChanged event.
      Dim xEmails As List(Of XElement) = xElement.Elements(XName.Get("emailAddress")).ToList
      For Each xEmail As XElement In xEmails
        Dim newAddress As New EmailAddress
        ' Childless entries are skipped rather than added empty.
        If newAddress.SetXml(xEmail) Then
          Items.Add(newAddress)
        End If
      Next
      Return True
    End Function

    Public Function GetMailAddressCollection() As MailAddressCollection
      Dim addressList As List(Of MailAddress) = (From item In Items Select item.GetMailAddress).ToList
      Dim mailAddresses As New MailAddressCollection
      For Each address As MailAddress In addressList
        ' Entries whose address could not be parsed come back as Nothing and are left out.
        If address IsNot Nothing Then mailAddresses.Add(address)
      Next
      Return mailAddresses
    End Function
  End Class
End Namespace
