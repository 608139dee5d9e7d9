Imports GaldeLio.MyriadDatabaseCore6.News.Database

Namespace News.SendTo
    Public Module SendToShared

        ''' <summary>
        ''' Returns Nothing for a blank file name or a file that cannot be opened. Otherwise it
        ''' returns a populated CMSSettings.
        ''' </summary>
        Public Function ReadFromIni(iniFilename As String) As CMSSettings

            ' Exit if parameters are invalid
            If String.IsNullOrWhiteSpace(iniFilename) Then Return Nothing

            ' Try to open INI file 
            Dim ini As IniFile.Ini
            Try
                ' Any failure to open or parse the file is reported only as a Nothing result. The
                ' exception is dropped.
                ini = New IniFile.Ini(iniFilename)
            Catch ex As Exception
                Return Nothing
            End Try

            ' Create the object to be returned from the loaded INI file
            Dim obj As New CMSSettings

            With obj

                ' Name and Display Name
                .Name = ini("Destination")?("CMS")
                ' The ?. lookups give Nothing when the Destination section is absent, instead of
                ' throwing.
                .DisplayName = ini("Destination")?("DisplayName")

                ' Values available in Myriad 5 .ini-files
                Dim hasAuthors As String = ini("Destination")?("HasAuthors")
                Dim hasStartDate As String = ini("Destination")?("HasStartDate")
                Dim hasEndDate As String = ini("Destination")?("HasEndDate")

                ' Optional values or values that are not yet present in Myriad 5 ini-files
                If hasAuthors > "" Then .HasAuthors = Convert.ToBoolean(hasAuthors)
                ' A blank or absent key keeps the class default. Convert.ToBoolean accepts only
                ' True or False in any case, and throws on anything else.
                If hasStartDate > "" Then .HasStartDate = Convert.ToBoolean(hasStartDate)
                If hasEndDate > "" Then .HasEndDate = Convert.ToBoolean(hasEndDate)

                ' Get the section for CMS publish categories from the INI file
                Dim iniCategorySection As IniFile.Section = ini("CmsCategories")

                ' Create a List of CMSCategory objects based on the values in the INI file
                .PublishCategories = New List(Of Database.Category)
                If iniCategorySection IsNot Nothing Then
                For Each categoryProperty As IniFile.Property In iniCategorySection
                    ' The key name becomes the description. Val reads only the leading number, so
                    ' "12 news" gives 12 and plain text gives 0.
                    Dim cat As New Database.Category With {
                        .Description = CType(categoryProperty, IniFile.Items.MajorIniItem).Name,
                        .Reference = CInt(Val(categoryProperty.Value))
                    }
                    .PublishCategories.Add(cat)
                Next
                End If

                ' Get field mappings from the ini
                .TitleField = If(ini("FieldMappings")?("TitleField"), .TitleField)
                .AbstractField = If(ini("FieldMappings")?("AbstractField"), .AbstractField)
                .BodyField = If(ini("FieldMappings")?("BodyField"), .BodyField)


                ' Default field values

                With .DefaultValues

                    ' Configure default start date settings
                    Dim startDateEnabled As String = GetINISetting(ini, "Defaults", "StartDateEnabled")
                    If startDateEnabled > "" Then .UseStartDate = CBool(startDateEnabled)
                    ' Offsets are in days and may be fractional, so 0.5 gives 12 hours. A missing
                    ' key reads as 0.
                    Dim startOffsetDays As Double = Val(GetINISetting(ini, "Defaults", "StartDateOffset"))
                    .StartDateOffset = TimeSpan.FromDays(startOffsetDays)

                    ' Configure default end date settings
                    Dim endDateEnabled As String = GetINISetting(ini, "Defaults", "EndDateEnabled")
                    If endDateEnabled > "" Then .UseEndDate = CBool(endDateEnabled)
                    Dim endOffsetDays As Double = Val(GetINISetting(ini, "Defaults", "EndDateOffset"))
                    .EndDateOffset = TimeSpan.FromDays(endOffsetDays)

                End With

                ' This value is in minutes, so 90 gives 1.5 hours. A missing key reads as 0 and
                ' replaces the 60-minute class default.
                Dim liftWarningMinutes As Double = Val(GetINISetting(ini, "Defaults", "LifespanWarning"))
                .LifeSpanWarning = TimeSpan.FromMinutes(liftWarningMinutes)

            End With

            ' return the object
            Return obj

        End Function

        ''' <summary>
        ''' Returns an empty string when the INI or the section is absent, so callers get text to
        ''' parse instead of a lookup on a missing section.
        ''' </summary>
        Private Function GetINISetting(ini As IniFile.Ini, sectionName As String, settingName As String) As String
            If ini Is Nothing Then Return ""
            If ini(sectionName) Is Nothing Then Return ""
            Return ini(sectionName)?(settingName)
        End Function

    End Module
End Namespace
