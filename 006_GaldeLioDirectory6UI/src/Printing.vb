Imports System.Windows
Imports System.Windows.Documents
Imports System.Windows.Markup
Imports GaldeLio.Directory6.UI.ContactsUi

''' <summary>
''' Lays a contact out on one page for printing.
''' </summary>
Public Class Printing

    ''' <summary>
    ''' The contact's details on an A4 page, and the document title.
    ''' </summary>
    Public Shared Async Function GetPrintDocumentPaginator(contact As Contact, directoryDb As DirectoryDatabase) As Task(Of (Paginator As DocumentPaginator, Title As String))
        Dim control As New ContactPrintControl
        With contact
            control.AddItem(Directory6.My.Resources.DirectoryStringResources.FullNameColonText, .Name)
            If .CompanyName > "" Then control.AddItem(Directory6.My.Resources.DirectoryStringResources.CompanyColonText, .CompanyName)
            If .JobTitle > "" Then control.AddItem(Directory6.My.Resources.DirectoryStringResources.JobTitleColonText, .JobTitle)
            If directoryDb IsNot Nothing Then
                Dim category = Await directoryDb.ReadCategoryNameAsync(.Category)
                If category > "" Then control.AddItem(GaldeLio.Localisation.My.Resources.GeneralResources.CategoryColonText, category)
            End If
            For Each item In {(.Telephone1, .Telephone2), (.Mobile, .Fax)}
                If item.Item1 > "" Then control.AddItem(Directory6.My.Resources.DirectoryStringResources.TelephoneColonText, item.Item1)
                If item.Item2 > "" Then control.AddItem(Directory6.My.Resources.DirectoryStringResources.TelephoneColonText, item.Item2)
            Next
            For Each mailAddress In {.Email1, .Email2, .Email3}
                If mailAddress > "" Then control.AddItem(Directory6.My.Resources.DirectoryStringResources.EmailAddressText, mailAddress)
            Next
            If .Address > "" Then control.AddItem(GaldeLio.Localisation.My.Resources.GeneralResources.AddressColonText, .Address)
            If .Notes > "" Then control.AddItem(GaldeLio.Localisation.My.Resources.GeneralResources.NotesColonText, .Notes)
        End With

        ' A4 at 96 dpi, with a margin.
        Dim pageSize As New Size(793.7, 1122.5)
        Dim page As New FixedPage With {.Width = pageSize.Width, .Height = pageSize.Height}
        control.Margin = New Thickness(48)
        page.Children.Add(control)
        Dim content As New PageContent
        CType(content, IAddChild).AddChild(page)
        Dim document As New FixedDocument
        document.DocumentPaginator.PageSize = pageSize
        document.Pages.Add(content)
        Return (document.DocumentPaginator, contact.ToString)
    End Function

End Class
