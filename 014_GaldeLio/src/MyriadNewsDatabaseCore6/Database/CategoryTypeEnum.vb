' Each category type has a bracketed name in its Description attribute.
Imports System.ComponentModel

Namespace MyriadNewsDatabaseCore6.Database

	Public Enum CategoryTypeEnum

		<Description("[StoryCategories]")>
		Story

		<Description("[BulletinCategories]")>
		Bulletin

		<Description("[Destinations]")>
		Destination

	End Enum

End Namespace
