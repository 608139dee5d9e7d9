' Reads contacts from the directory database in two ways. The filtered read runs one query on
' Contacts, left-joined to SecurityGroups and ContactCategories, and adds a WHERE clause only for
' the filter fields that are set. Each row becomes a lightweight FilteredContact. The phone search
' first finds matching Reference values by phone-number key, then loads each full Contact through
' ReadContactAsync. Both methods open their own connection for each call, and both log failures
' through Append, but only the phone search rethrows.
Imports System.Data.Common
Imports System.Data.SqlClient
Imports GaldeLio.Common6

Partial Public Class DirectoryDatabase
   Implements System.ComponentModel.INotifyPropertyChanged


   ''' <summary>
   ''' Results are ordered by Name. A Nothing filterParams skips every condition, including the
   ''' deleted-status check, so deleted contacts are returned too.
   ''' </summary>
   Public Async Function ReadFilteredContactsAsync(filterParams As FilterContactsParams, silentMode As Boolean) As Task(Of List(Of FilteredContact))
      Dim returnValues As New List(Of FilteredContact)
      Try
         Using connection = Await SqlConnectionSettings.GetDatabaseConnectionAsync(DatabaseName, silentMode)
            Using command As New SqlCommand("SELECT  Contacts.Reference, Contacts.Guid, Contacts.LastModified, Contacts.Name, Contacts.LoginName, Contacts.Status,
Contacts.Email1, Contacts.LoginFlags,
Contacts.SecurityGroup, SecurityGroups.Description AS SecurityGroupDescription,
ContactCategories.Description as ContactCategoryDescription

FROM    Contacts 
   LEFT OUTER JOIN  SecurityGroups ON Contacts.SecurityGroup = SecurityGroups.Reference
   LEFT OUTER JOIN  ContactCategories ON Contacts.Category = ContactCategories.Reference", connection)
               If filterParams IsNot Nothing Then
                  ' Each condition adds " AND " only when the clause already has text, so the
                  ' first condition has no leading AND. For example, search text plus
                  ' IncludeDeleted=False gives "(... LIKE @SEARCHTEXT) AND (Status is NULL or
                  ' Status<>@NotItemStatus)".
                  Dim whereClause = ""
                  If String.IsNullOrWhiteSpace(filterParams.SearchText) = False Then
                     ' The OR group is wrapped in parentheses so that later AND conditions apply
                     ' to the whole text match, not just to the last LIKE.
                     whereClause += "([Contacts].Name LIKE @SEARCHTEXT OR "
                     whereClause += "Company LIKE @SEARCHTEXT OR "
                     whereClause += "PhoneNumber1 LIKE @SEARCHTEXT OR "
                     whereClause += "PhoneNumber2 LIKE @SEARCHTEXT OR "
                     whereClause += "MobileNumber LIKE @SEARCHTEXT OR "
                     whereClause += "FaxNumber LIKE @SEARCHTEXT OR "
                     whereClause += "Email1 LIKE @SEARCHTEXT OR "
                     whereClause += "Email2 LIKE @SEARCHTEXT OR "
                     whereClause += "Email3 LIKE @SEARCHTEXT OR "
                     whereClause += "Website1 LIKE @SEARCHTEXT OR "
                     whereClause += "Website2 LIKE @SEARCHTEXT OR "
                     whereClause += "Notes LIKE @SEARCHTEXT OR "
                     whereClause += "MixcloudAccount LIKE @SEARCHTEXT OR "
                     whereClause += "LoginName LIKE @SEARCHTEXT)"

                     ' Surrounding the text with % makes this a contains match. For example, "smi"
                     ' becomes "%smi%", which matches "Smith". Any % or _ the user types also acts
                     ' as a LIKE wildcard.
                     command.Parameters.AddWithValue("@SEARCHTEXT", "%" + filterParams.SearchText + "%")
                  End If
                  ' A Reference of -1 or lower means no category filter. The references returned
                  ' by GetChildCategoriesReferenceList are joined with commas and written directly
                  ' into the IN list.
                  If filterParams.SelectedCategory IsNot Nothing AndAlso filterParams.SelectedCategory.Reference > -1 Then
                     If String.IsNullOrWhiteSpace(whereClause) = False Then
                        whereClause += " AND "
                     End If
                     Dim categories = Join((GetChildCategoriesReferenceList(filterParams.SelectedCategory)).ToArray, ",")
                     whereClause += String.Format(" Category IN ({0})", categories)
                  End If
                  If filterParams.OnlyShowUsers = True Then
                     If String.IsNullOrWhiteSpace(whereClause) = False Then
                        whereClause += " AND "
                     End If
                     ' Comparing LoginName > '' leaves out both empty login names and NULL ones,
                     ' because a comparison with NULL is never true.
                     whereClause += " LoginName >''"
                  End If
                  If filterParams.IncludeDeleted = False Then
                     If String.IsNullOrWhiteSpace(whereClause) = False Then
                        whereClause += " AND "
                     End If
                     ' A NULL status counts as not deleted, which matches the row mapping below,
                     ' where NULL defaults to Normal.
                     whereClause += " (Status is NULL or Status<>@NotItemStatus)"
                     command.Parameters.Add("@NotItemStatus", Data.SqlDbType.Int).Value = CInt(DirectoryItemStatusFlags.Deleted)
                  End If
                  If String.IsNullOrWhiteSpace(whereClause) = False Then
                     command.CommandText += " WHERE " + whereClause
                  End If
               End If

               ' This is appended last because ORDER BY must follow any WHERE clause.
               command.CommandText += " ORDER BY [Name]"

               Using sdr = Await command.ExecuteReaderAsync
                  Do While Await sdr.ReadAsync
                     Dim guidValue = Guid.Empty
                     ' A DBNull value gives "" from ToString, so TryParse fails and guidValue
                     ' stays Guid.Empty.
                     Guid.TryParse(sdr("Guid").ToString(), guidValue)

                     Dim status As DirectoryItemStatusFlags = DirectoryItemStatusFlags.Normal
                     If sdr("Status") IsNot DBNull.Value Then
                        status = CType(sdr("Status"), DirectoryItemStatusFlags)
                     End If

                     ' Concatenating with "" turns DBNull into an empty string before CStr.
                     ' LastModified is marked as UTC. The disabled flag is true only when
                     ' LoginFlags is not null and has the Disabled bit set.
                     returnValues.Add(New FilteredContact(CInt(sdr("Reference")), guidValue, _
                                                          CDate(DateTime.SpecifyKind(DatabaseMethods.SafeItem(sdr, "LastModified", Date.MinValue), DateTimeKind.Utc)), _
                                                          CStr((sdr("Name") & "")), _
                                                          (CStr(sdr("LoginName") & "")), _
                                                          DatabaseMethods.SafeItem(sdr, "Email1", ""), _
                                                          (CStr(sdr("ContactCategoryDescription") & "")), _
                                                          CStr((sdr("SecurityGroupDescription") & "")), _
                                                          (Not IsDBNull(sdr("LoginFlags")) AndAlso Convert.ToBoolean((sdr("LoginFlags") And Contact.LoginFlagsEnum.Disabled))), status))
                  Loop
               End Using
            End Using
         End Using
      Catch ex As Exception
         ' The exception is not rethrown, so the caller gets whatever rows were read so far. An
         ' empty list can therefore mean either no matches or a failure.
         Append(String.Format("Failed to read contacts : {0}", ex.Message))
      End Try
      Return returnValues
   End Function

   ''' <summary>
   ''' Find the contacts by phone number
   ''' </summary>
   ''' <param name="phoneNumber">Phone number - can have international codes, whitespace and a leading +</param>
   ''' <param name="silentMode"></param>
   ''' <returns></returns>
   Public Async Function ReadContactsByPhoneNumberAsync(phoneNumber As String, silentMode As Boolean) As Task(Of List(Of Contact))

      ' Build a key to search with
      Dim stringKey As String = DirectoryShared.CreateKeyFromPhoneNumber(phoneNumber)

      Dim returnValues As New List(Of Contact)
      Try
         Using connection = Await SqlConnectionSettings.GetDatabaseConnectionAsync(DatabaseName, silentMode)
            ' Only Reference is selected here. The % on both sides matches the key anywhere inside
            ' PhoneNumberKey, so a shorter number matches every contact whose key contains it.
            Using command As New SqlCommand("SELECT [Reference] FROM [Contacts] WHERE [PhoneNumberKey] LIKE @PhoneNumber", connection)
               command.Parameters.AddWithValue("@PhoneNumber", "%" + stringKey + "%")
               Using sdr = Await command.ExecuteReaderAsync
                  Do While Await sdr.ReadAsync
                     ' Each match is loaded in full by a separate ReadContactAsync call while this
                     ' reader is still open, so n matches cost n+1 queries. A Nothing result is
                     ' skipped.
                     Dim foundContact = Await ReadContactAsync(sdr("Reference"), silentMode)
                     If foundContact IsNot Nothing Then
                        returnValues.Add(foundContact)
                     End If
                  Loop
               End Using
            End Using
         End Using
      Catch ex As Exception
         Append(String.Format("Failed to read contacts : {0}", ex.Message))
         ' Unlike the filtered read, this method rethrows after logging, so callers see the
         ' failure.
         Throw
      End Try
      Return returnValues
   End Function


End Class
