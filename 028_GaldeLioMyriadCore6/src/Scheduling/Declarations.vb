Imports GaldeLio.Localisation

Namespace Scheduling
<NotLocalizable()>
Public Class Declarations

#Region " Assignment "
	''' <summary>Maximum number of weeks in one (1) hour of assignment numbers and (short) program names.</summary>
	Public Const MAX_NUMBER_ASSIGNMENT_WEEKS As Integer = 8

	''' <summary>Virtual Category Number to indicate that the <see cref="CategoryEnum">Bookend-value Number</see> should be used as the <see cref="CategoryEnum">event's Category</see> (ie [<see cref="PlaybackTiming"/>] categories).</summary>
	Public Const USEGOALS_CATEGORY_NUMBER As Integer = -1

	''' <summary>Virtual Category Number to identify Simulcast Scheduling Events.</summary>
	Public Const SIMULCAST_CATEGORY_NUMBER As Integer = -2
	Public Const SIMULCAST_CATEGORY_NAME As String = "(Simulcast)"

	''' <summary>Virtual Attribute Number to mark Jingles as having "not set" values when specific Attributes are needed.</summary>
	Public Const NOTSET_ATTRIBUTE_NUMBER As Integer = -100
	''' <summary>Virtual Attribute Name for a Jingle with <see cref="NOTSET_ATTRIBUTE_NUMBER">missing specific Attributes</see>.</summary>
	Public Const NOTSET_ATTRIBUTE_NAME As String = "(Not Set)"

	''' <summary>Virtual Category Number to mark a named event that collects all assignments to a parent Category (from <see cref="MyriadCore6.bmConfiguration.virt_category">virt_category</see> table).</summary>
	Public Const VIRTUAL_CATEGORY_NUMBER As Integer = -101
	''' <summary>Virtual Category Name in assignment listings.</summary>
	Shared Public ReadOnly VIRTUAL_CATEGORY_NAME As String = "(Virtual Category)"

#End Region

End Class
End Namespace
