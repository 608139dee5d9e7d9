' Chooses how text matches a field: the whole field, its start, or anywhere in it.
Imports System.ComponentModel

Namespace MyriadNewsDatabaseCore6

	Public Enum TextMatchTypeEnum

		<Description("Match the whole field")>
		WholeField

		<Description("Start of the field")>
		Start

		<Description("Anywhere in the field")>
		Anywhere

	End Enum

End Namespace
