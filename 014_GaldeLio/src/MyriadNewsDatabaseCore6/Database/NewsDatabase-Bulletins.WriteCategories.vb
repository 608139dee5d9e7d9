' Forwards bulletin category writes to the shared category writer, tagging them with the bulletin
' category type so that one routine serves the bulletin part of the news database interface.
Imports System.ServiceModel
Imports System.Transactions
Imports System.Data.SqlClient
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6
Imports GaldeLio.MyriadDatabaseCore6.News
Imports GaldeLio.MyriadDatabaseCore6.News.Database
Imports GaldeLio.MyriadNewsDatabaseCore6.Database

Namespace MyriadNewsDatabaseCore6.Database

    Partial Class NewsDatabase

#Region "Methods"

        Public Async Function WriteBulletinCategoriesAsync(categories As List(Of Category)) As Task(Of BooleanResult) Implements MyriadDatabaseCore6.News.Database.INewsDatabase.WriteBulletinCategoriesAsync
            Return Await WriteCategoriesAsync(CategoryTypeEnum.Bulletin, categories)
        End Function

#End Region

    End Class

End Namespace
