' Picks whether a text source is plain text or HTML, or NewsML.
Imports System.ComponentModel

Namespace MyriadNewsDatabaseCore6.Sources

	Public Enum TextSourceFormatEnum

		<Description("Plain text or HTML formatted")> Plain
		<Description("NewsML v1.2 or NewsML G2")> NewsML

	End Enum

End Namespace
