Imports GaldeLio.Common6.DirectoryFn


Public Class DayCodeValidator

	Public Shared Sub ValidateDayCode(ByVal dayCode As String, ByVal PSquid As String, ByVal licenseName As String, ByVal productId As Integer)

		___BRDebug.EnterMethod2(DebugMode.Directory, "", "ValidateDayCode", "D:\Developer\Repos\Directory6\Directory6\Login\DayCodeValidator.vb", 17)

		Try

			' D6-140 Disallow blank (unset) license names
			If (String.IsNullOrWhiteSpace(licenseName)) Then Throw New ArgumentException(My.Resources.DirectoryStringResources.DaycodeNoLoginUnlicensedErrorText)

			' Check for blank key
			If (String.IsNullOrWhiteSpace(PSquid)) Then Throw New ArgumentException(My.Resources.DirectoryStringResources.DaycodeNoLoginNoPSquidErrorText)


			If (PSquid.Equals("EVAL", StringComparison.InvariantCultureIgnoreCase) AndAlso licenseName.Equals("Evaluation", StringComparison.InvariantCultureIgnoreCase)) Then
				If (dayCode.Equals("1234", StringComparison.InvariantCultureIgnoreCase)) Then
					Exit Sub
				Else
					Throw New ArgumentException(String.Format(My.Resources.DirectoryStringResources.DaycodeInstantEvalErrorText, "1234"))
				End If
			End If

			' Check for blank daycode
			If (String.IsNullOrWhiteSpace(dayCode)) Then Throw New ArgumentException(My.Resources.DirectoryStringResources.DaycodeInvalidErrorText)

			' The first part of the daycode is made from the PSquid ID and the date
			Dim daycodePsquidValue As Integer = SpreadBits(GetChecksum(PSquid.ToLower), False) Or SpreadBits(CByte(Math.Floor(Now.ToOADate) Mod 255), True)


			' The second part of the daycode is made from the product ID and the date
			Dim daycodeProductValue As Integer = SpreadBits(CByte(productId Mod 255), True) Or SpreadBits(CByte(Math.Floor(Now.ToOADate) Mod 255), False)

			' Check the daycode matches
			Dim expectedDayCode As String = PadHexString(GetChecksum(licenseName.ToUpper), 2) &
																				 PadHexString(daycodePsquidValue, 4) &
																				 PadHexString(daycodeProductValue, 4)

			If (dayCode.ToUpper.Trim <> expectedDayCode.ToUpper.Trim) Then

				Throw New ArgumentException(My.Resources.DirectoryStringResources.DaycodeInvalidErrorText)

			End If

		Catch ex As Exception
			___BRDebug.Append(ex.Message, DebugMode.Directory, DebugIndent.None)
			Throw
		Finally
			___BRDebug.ExitMethod2(DebugMode.Directory, "", "ValidateDayCode", "D:\Developer\Repos\Directory6\Directory6\Login\DayCodeValidator.vb", 62)
		End Try
	End Sub
End Class
