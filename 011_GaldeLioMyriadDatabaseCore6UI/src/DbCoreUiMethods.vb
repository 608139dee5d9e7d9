' Opens a web search for an artist name or an item title, using the search URL templates held in
' the database's media settings. Both functions trim the text and URL-encode it. They then
' substitute it into the template's placeholder tokens and pass the finished address to
' OpenWebpage. They return False without opening anything when the database is Nothing or the
' trimmed text is blank.
Imports System.Net
Imports GaldeLio.WebUtilitiesShared
Public Module DbCoreUiMethods
   Public Function QuickArtistLookup(ByVal database As MyriadDatabase, ByVal artistName As String) As Boolean
      If database Is Nothing Then Return False
      artistName = artistName.Trim
      If artistName = "" Then Return False
      artistName = WebUtility.UrlEncode(artistName)
      ' Both placeholder spellings are replaced case-insensitively at every occurrence (count -1),
      ' so a template using either form works; for example "Daft Punk" is inserted as "Daft+Punk".
      Return OpenWebpage(Replace(Replace(database.DatabaseSettings.Media.SearchUrls(DatabaseSettings.MediaWallSettings.SearchUrlsEnum.Artist).Url, "<ARTIST>", artistName, 1, -1, CompareMethod.Text), "<ARTISTNAME>", artistName, 1, -1, CompareMethod.Text))
   End Function

   Public Function QuickTitleLookup(ByVal database As MyriadDatabase, ByVal itemTitle As String) As Boolean
      If database Is Nothing Then Return False
      itemTitle = itemTitle.Trim
      If itemTitle = "" Then Return False
      itemTitle = WebUtility.UrlEncode(itemTitle)
      Return OpenWebpage(Replace(Replace(database.DatabaseSettings.Media.SearchUrls(DatabaseSettings.MediaWallSettings.SearchUrlsEnum.Title).Url, "<TITLE>", itemTitle, 1, -1, CompareMethod.Text), "<ITEMTITLE>", itemTitle, 1, -1, CompareMethod.Text))
   End Function
End Module
