' Lists where priority codes are searched in a story.
Imports System.ComponentModel

Namespace MyriadNewsDatabaseCore6.Sources

	Public Enum TextFieldSearchOrderEnum

		''' <summary>
		''' Skips any search and uses the set priority.
		''' </summary>
		<Description("Just move it to the Priority specified below")>
		UseDefault

		<Description("Check the beginning of the Title for the codes above")>
		CheckTitleStart

		''' <summary>
		''' The two-step members check the title first and then the cut number.
		''' </summary>
		<Description("Check the start of the Title, then the Cut Number")>
		CheckTitleStartCut

		<Description("Check the whole Title for the codes above")>
		CheckTitle

		<Description("Check the whole Title, then the Cut Number")>
		CheckTitleCut

		<Description("Check the Cut Number for the codes above")>
		CheckCut

	End Enum

End Namespace
