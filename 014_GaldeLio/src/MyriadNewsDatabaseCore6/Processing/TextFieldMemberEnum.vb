' Names the fields of a text story, such as title, author, body, date and time, plus five numbered
' Remove slots, each with a display label.
Imports System.ComponentModel

Namespace MyriadNewsDatabaseCore6.Processing

	Public Enum TextFieldMemberEnum

		<Description("Header")>
		Header

		<Description("Title")>
		Title

		<Description("Author")>
		Author

		<Description("Destination")>
		Destination

		<Description("Category Code")>
		CategoryCode

		<Description("Priority Code")>
		PriorityCode

		<Description("Cut")>
		Cut

		<Description("Media ID")>
		MediaId

		<Description("Audio File")>
		AudioFile

		<Description("Out Cue")>
		OutCue

		<Description("Body")>
		Body

		''' <summary>
		''' Date and Time are bracketed because both are Visual Basic keywords.
		''' </summary>
		<Description("Date")>
		[Date]

		<Description("Time")>
		[Time]

		<Description("Remove 1")>
		Remove1

		<Description("Remove 2")>
		Remove2

		<Description("Remove 3")>
		Remove3

		<Description("Remove 4")>
		Remove4

		<Description("Remove 5")>
		Remove5

	End Enum

End Namespace
