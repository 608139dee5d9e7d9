' Bit flags, combined with Or, that choose which parts of a time to keep; 4096 adds leading
' zeroes.
Namespace MyriadNewsDatabaseCore6

	<Flags> _
	Public Enum TrimTimeParts As Integer
		''' <summary>
		''' Milliseconds is 16, above the 1 to 8 run, so it never overlaps Hundredths.
		''' </summary>
		Milliseconds = 16
		Hundredths = 1
		Secs = 2
		Mins = 4
		Hours = 8

		MinsSecs = 2 Or 4

		MinsSecsHundredths = 1 Or 2 Or 4

		HoursMins = 4 Or 8

		HoursMinsSecs = 2 Or 4 Or 8

		HoursMinsSecsHundredths = 1 Or 2 Or 4 Or 8

		HoursMinsSecsMilliseconds = 2 Or 4 Or 8 Or 16

		LeadingZeroes = 4096

		''' <summary>
		''' Each L member is its plain counterpart plus 4096; for example, LMinsSecs is 4096 + 2 + 4
		''' = 4102.
		''' </summary>
		LHundredths = 4096 Or 1
		LSecs = 4096 Or 2
		LMinsSecs = 4096 Or 2 Or 4
		LMinsSecsHundredths = 4096 Or 1 Or 2 Or 4
		LHoursMins = 4096 Or 4 Or 8
		LHoursMinsSecs = 4096 Or 2 Or 4 Or 8
		LHoursMinsSecsHundredths = 4096 Or 1 Or 2 Or 4 Or 8
		LHoursMinsSecsMilliseconds = 4096 Or 2 Or 4 Or 8 Or 16
	End Enum

End Namespace
