' Validates each mAirList-to-Myriad attribute mapping by checking whether the source attribute's
' kind can be stored in the chosen destination media field or media attribute. Each mapping is
' marked invalid with a resource message on failure. Some combinations are judged by kind alone.
' Others, for media field destinations, need the source values read from the mAirList SQLite
' item_attributes table and test-converted by DataWillCoerce. In silent mode every mapping is
' checked and flagged; otherwise the first failure throws and stops the loop.
Imports GaldeLio.Common6

Namespace ThirdParty.mAirList

    Partial Public Class mAirListDatabase

        ''' <summary>
        ''' Only ever sets IsValid to False; mappings that pass keep whatever IsValid and
        ''' ValidationMessage they had before the call. Because this is an Async Function, an
        ''' exception thrown in non-silent mode surfaces when the returned Task is awaited.
        ''' </summary>
        Public Async Function ValidateSourceDestinationDataTypesAsync(ByVal mappings As AttributeMappingCollection, ByVal silentMode As Boolean) As Task

            ' Completes at once; the only real asynchronous work is the database read in the
            ' value-check path below.
            Await Task.CompletedTask

            'Load the source and destination fields into the command parameters so we can test data types
            For Each MAirListMediaFieldKVP In mappings.Mappings

                ' Mappings whose source Tag is not an mAirListAttribute yield Nothing here and are
                ' skipped entirely by the check that follows, so they are never flagged.
                Dim maLAttr As mAirListAttribute = TryCast(MAirListMediaFieldKVP.Source.Tag, mAirListAttribute)


                If maLAttr IsNot Nothing Then

                    ' Declared inside the loop, so it starts as False again for every mapping.
                    Dim CausesDataLoss As Boolean = False

                    ' Only the MediaField and MediaAttribute destination types are validated; any
                    ' other destination type passes through untouched.
                    Select Case MAirListMediaFieldKVP.Destination.DestinationType

                        Case DestinationAttribute.DestinationTypeEnum.MediaField

                            ' A media field destination with no field chosen cannot be
                            ' type-checked at all, so it is flagged before any data type lookup.
                            If MAirListMediaFieldKVP.Destination.MediaField Is Nothing Then
                                MAirListMediaFieldKVP.IsValid = False
                                Dim errMsg As String = String.Format(My.Resources.DatabaseResources.DestinationMediaFieldForSource0IsNotSetText, maLAttr.Name)
                                MAirListMediaFieldKVP.ValidationMessage = errMsg
                                If silentMode = False Then
                                    Throw New Exception(errMsg)
                                End If
                                ' Skips the rest of the checks for this mapping, since they all
                                ' dereference MediaField.
                                Continue For
                            End If

                            ' Set for kinds whose values might convert, depending on the stored
                            ' data, so the actual values must be inspected rather than rejected by
                            ' kind.
                            Dim causesValueCheck As Boolean = False

                            ' Each kind in the nested cases sets at most one of the two flags.
                            ' Kinds not listed under a data type, and destination types not listed
                            ' at all, set neither and are accepted. For example, a Check source
                            ' into a Number field passes, while Check into DateTime is flagged.
                            Select Case MAirListMediaFieldKVP.Destination.MediaField.DataType

                                ' For String destinations only MultiLine text is rejected, and no
                                ' value check is ever needed.
                                Case MediaFieldMapping.DataTypeEnum.String

                                    Select Case maLAttr.Kind


                                        Case mAirListAttribute.KindEnum.MultiLine

                                            CausesDataLoss = True

                                    End Select


                                Case MediaFieldMapping.DataTypeEnum.DateTime

                                    Select Case maLAttr.Kind

                                        Case mAirListAttribute.KindEnum.Check
                                            CausesDataLoss = True


                                        Case mAirListAttribute.KindEnum.DatabaseItem
                                            CausesDataLoss = True

                                        Case mAirListAttribute.KindEnum.DropDown
                                            ' A DropDown source into a DateTime field is accepted
                                            ' only if every stored value parses as a date and
                                            ' time.
                                            causesValueCheck = True

                                        Case mAirListAttribute.KindEnum.DropDownList
                                            CausesDataLoss = True

                                        Case mAirListAttribute.KindEnum.ITunesTrackID
                                            CausesDataLoss = True

                                        Case mAirListAttribute.KindEnum.MultiCheck
                                            CausesDataLoss = True


                                        Case mAirListAttribute.KindEnum.MultiLine
                                            CausesDataLoss = True

                                        Case mAirListAttribute.KindEnum.Season
                                            CausesDataLoss = True

                                        Case mAirListAttribute.KindEnum.SingleLineText
                                            causesValueCheck = True


                                        Case mAirListAttribute.KindEnum.Special_Storage
                                            CausesDataLoss = True
                                    End Select

                                ' For Float the only kind that triggers a value check is
                                ' SingleLineText; DropDown and DropDownList are rejected outright
                                ' here, unlike for Number.
                                Case MediaFieldMapping.DataTypeEnum.Float

                                    Select Case maLAttr.Kind

                                        Case mAirListAttribute.KindEnum.Date
                                            CausesDataLoss = True

                                        Case mAirListAttribute.KindEnum.DateTime
                                            CausesDataLoss = True

                                        Case mAirListAttribute.KindEnum.DropDown
                                            CausesDataLoss = True

                                        Case mAirListAttribute.KindEnum.DropDownList
                                            CausesDataLoss = True

                                        Case mAirListAttribute.KindEnum.ITunesTrackID
                                            CausesDataLoss = True

                                        Case mAirListAttribute.KindEnum.MultiCheck
                                            CausesDataLoss = True

                                        Case mAirListAttribute.KindEnum.MultiLine
                                            CausesDataLoss = True

                                        Case mAirListAttribute.KindEnum.Season
                                            CausesDataLoss = True

                                        Case mAirListAttribute.KindEnum.SingleLineText
                                            causesValueCheck = True

                                        Case mAirListAttribute.KindEnum.Time
                                            CausesDataLoss = True

                                        Case mAirListAttribute.KindEnum.Special_Storage
                                            CausesDataLoss = True
                                    End Select

                                Case MediaFieldMapping.DataTypeEnum.Number

                                    Select Case maLAttr.Kind

                                        Case mAirListAttribute.KindEnum.Date
                                            CausesDataLoss = True

                                        Case mAirListAttribute.KindEnum.DateTime
                                            CausesDataLoss = True

                                        Case mAirListAttribute.KindEnum.DropDown
                                            causesValueCheck = True

                                        Case mAirListAttribute.KindEnum.DropDownList
                                            causesValueCheck = True

                                        Case mAirListAttribute.KindEnum.MultiCheck
                                            CausesDataLoss = True

                                        Case mAirListAttribute.KindEnum.MultiLine
                                            CausesDataLoss = True

                                        Case mAirListAttribute.KindEnum.Season
                                            CausesDataLoss = True

                                        Case mAirListAttribute.KindEnum.SingleLineText
                                            causesValueCheck = True

                                        Case mAirListAttribute.KindEnum.Time
                                            CausesDataLoss = True

                                        Case mAirListAttribute.KindEnum.Special_Storage
                                            CausesDataLoss = True

                                    End Select

                            End Select

                            ' A fresh connection is opened for each mapping that needs a value
                            ' check and is disposed when the check ends.
                            If causesValueCheck Then

                                Using cnn As New SQLite.SQLiteConnection(ConnectionString)
                                    Await cnn.OpenAsync()
                                    ' DISTINCT means each different stored value of the attribute
                                    ' is converted only once, however many items share it.
                                    Dim sql1 As String = "SELECT DISTINCT [value] FROM [item_attributes] WHERE [name] = @Name"

                                    Using cmd1 As New SQLite.SQLiteCommand(sql1, cnn)

                                    cmd1.Parameters.AddWithValue("@Name", maLAttr.Name)

                                    ' Returns (True, Nothing) when every non-blank value converts.
                                    ' Otherwise it returns False together with the first value
                                    ' that failed, which is quoted in the message below.
                                    Dim valid = Await DataWillCoerce(cmd1, MAirListMediaFieldKVP.Destination.MediaField.DataType)

                                    If valid.Item1 = False Then
                                        MAirListMediaFieldKVP.IsValid = False
                                        ' Arguments are the source name, the offending value, the
                                        ' field's display name, the field data type's description
                                        ' and a line feed, filling placeholders 0 to 4.
                                        Dim errMsg As String = String.Format(My.Resources.DatabaseResources.TheMAirListDatabaseContainsValuesInTheSourceAttribute0EG1ThatCannotBeConvertedToTheDataTypeOfTheSelectedDestinationMediaField2344PleaseEitherChangeTheMappingOrCorrectTheDataInTheMAirListDatabaseText, maLAttr.Name, valid.Item2, MAirListMediaFieldKVP.Destination.MediaField.DisplayName, EnumFunctions.EnumDescription(MAirListMediaFieldKVP.Destination.MediaField.DataType), ControlChars.Lf)

                                        MAirListMediaFieldKVP.ValidationMessage = errMsg
                                        If silentMode = False Then
                                            Throw New Exception(errMsg)
                                        End If
                                    End If

                                    End Using

                                End Using

                            End If


                            ' The value-check path and this data-loss path never both fire for one
                            ' mapping, because each kind sets only one of the two flags.
                            If CausesDataLoss Then
                                MAirListMediaFieldKVP.IsValid = False
                                Dim errMsg As String = String.Format(My.Resources.DatabaseResources.TheSourceAttribute01IsOfAFormatThatCannotBeMappedToTheSelectedDestinationMediaField2344PleaseEitherChangeTheMappingOrCorrectTheDataInTheMAirListDatabaseText, maLAttr.Name, EnumFunctions.EnumDescription(maLAttr.Kind), MAirListMediaFieldKVP.Destination.MediaField.DisplayName, EnumFunctions.EnumDescription(MAirListMediaFieldKVP.Destination.MediaField.DataType), ControlChars.Lf)

                                MAirListMediaFieldKVP.ValidationMessage = errMsg
                                If silentMode = False Then
                                    Throw New Exception(errMsg)
                                End If
                            End If

                        Case DestinationAttribute.DestinationTypeEnum.MediaAttribute

                            ' Kinds with empty cases below are accepted into any media attribute.
                            ' Kinds not listed at all, such as Check or DatabaseItem, are accepted
                            ' too.
                            Select Case maLAttr.Kind

                                Case mAirListAttribute.KindEnum.Date
                                    CausesDataLoss = True

                                Case mAirListAttribute.KindEnum.DateTime
                                    CausesDataLoss = True

                                Case mAirListAttribute.KindEnum.ITunesTrackID
                                    CausesDataLoss = True

                                Case mAirListAttribute.KindEnum.MultiCheck

                                    ' MultiCheck values are only accepted into a
                                    ' MyriadKeyedAttribute; any other attribute type, or none, is
                                    ' flagged.
                                    If MAirListMediaFieldKVP.Destination.MediaAttribute Is Nothing OrElse MAirListMediaFieldKVP.Destination.MediaAttribute.AttributeType <> MyriadMediaEngineCore6.AttributeTypeInfo.AttributesTypeEnum.MyriadKeyedAttribute Then
                                        CausesDataLoss = True
                                    End If

                                Case mAirListAttribute.KindEnum.MultiLine
                                    CausesDataLoss = True

                                Case mAirListAttribute.KindEnum.Season

                                    If MAirListMediaFieldKVP.Destination.MediaAttribute Is Nothing Then
                                        CausesDataLoss = True
                                    Else
                                        Select Case MAirListMediaFieldKVP.Destination.MediaAttribute.AttributeType

                                            ' An empty case body means acceptance: Season may go
                                            ' into attribute types whose enum values run from 1 to
                                            ' 4, or into a MyriadKeyedAttribute. Anything else is
                                            ' flagged.
                                            Case CType(1, MyriadMediaEngineCore6.AttributeTypeInfo.AttributesTypeEnum) To CType(4, MyriadMediaEngineCore6.AttributeTypeInfo.AttributesTypeEnum), MyriadMediaEngineCore6.AttributeTypeInfo.AttributesTypeEnum.MyriadKeyedAttribute

                                            Case Else
                                                CausesDataLoss = True

                                        End Select
                                    End If


                                Case mAirListAttribute.KindEnum.Time
                                    CausesDataLoss = True

                                Case mAirListAttribute.KindEnum.SingleLineText


                                Case mAirListAttribute.KindEnum.DropDown


                                Case mAirListAttribute.KindEnum.DropDownList


                                Case mAirListAttribute.KindEnum.Special_Storage


                            End Select

                            ' A missing destination attribute invalidates the mapping whatever the
                            ' source kind, even for kinds that set no flag above.
                            If CausesDataLoss = True OrElse MAirListMediaFieldKVP.Destination.MediaAttribute Is Nothing Then

                                MAirListMediaFieldKVP.IsValid = False

                                Dim errMsg As String

                                ' When the attribute is missing, that message takes priority over
                                ' the data-loss message, which needs the attribute's type to be
                                ' formatted.
                                If MAirListMediaFieldKVP.Destination.MediaAttribute Is Nothing Then
                                    errMsg = My.Resources.DatabaseResources.NoDestinationMediaAttributeSelectedText
                                Else
                                    errMsg = String.Format(My.Resources.DatabaseResources.TheSourceAttribute01IsAFormatThatCannotBeMappedToTheSelectedDestinationMediaAttribute233PleaseEitherChangeTheMappingOrCorrectTheDataInTheMAirListDatabaseText, maLAttr.Name, EnumFunctions.EnumDescription(maLAttr.Kind), EnumFunctions.EnumDescription(MAirListMediaFieldKVP.Destination.MediaAttribute.AttributeType), ControlChars.Lf)
                                End If


                                MAirListMediaFieldKVP.ValidationMessage = errMsg
                                If silentMode = False Then
                                    Throw New Exception(errMsg)
                                End If
                            End If

                    End Select

                End If

            Next
        End Function

        ''' <summary>
        ''' Reads the first column of each row returned by cmd and tries to parse it as the
        ''' destination type. Number uses Int64Converter, so "42" passes but "3.5" fails and returns
        ''' (False, "3.5"). The reader is disposed here, but the command and its connection remain
        ''' the caller's.
        ''' </summary>
        Private Async Function DataWillCoerce(ByVal cmd As SQLite.SQLiteCommand, ByVal destType As MediaFieldMapping.DataTypeEnum) As Task(Of (Boolean, String))

            ' The query runs before the destination type is checked, so for an unsupported type
            ' the reader is opened and then closed by the early return.
            Dim mediaDataReader As Common.DbDataReader = Await cmd.ExecuteReaderAsync
            Dim cvt As ComponentModel.TypeConverter = Nothing

            Using (mediaDataReader)

                Select Case destType

                    Case MediaFieldMapping.DataTypeEnum.Number
                        cvt = New ComponentModel.Int64Converter
                    Case MediaFieldMapping.DataTypeEnum.DateTime
                        cvt = New ComponentModel.DateTimeConverter
                    Case MediaFieldMapping.DataTypeEnum.Float
                        cvt = New ComponentModel.DoubleConverter
                    ' String and any other data type need no conversion test, so the check reports
                    ' success immediately.
                    Case Else
                        Return (True, Nothing)
                End Select

                Do While Await mediaDataReader.ReadAsync

                    ' Database NULLs become Nothing so that the blank test below skips them along
                    ' with empty and whitespace-only values.
                    Dim rawValue As String = If(mediaDataReader.IsDBNull(0), Nothing, mediaDataReader.GetString(0))

                    If String.IsNullOrWhiteSpace(rawValue) = False Then

                        Try
                            ' Only the success or failure of the conversion matters; the converted
                            ' object is discarded.
                            Dim o = cvt.ConvertFromString(rawValue)
                        Catch ex As Exception
                            ' Stops at the first value that fails to convert, so later bad values
                            ' are not reported.
                            Return (False, rawValue)
                        End Try

                    End If

                Loop

            End Using

            ' Also reached when the query returns no rows, meaning an attribute with no stored
            ' values always passes.
            Return (True, Nothing)

        End Function

        ''' <summary>
        ''' Runs an already prepared command on its own new connection and returns the scalar result
        ''' as an Integer.
        ''' </summary>
        Private Async Function ExecuteScalarQuery(ByVal cmd As SQLite.SQLiteCommand) As Task(Of Integer)


            Using cnn As New SQLite.SQLiteConnection(ConnectionString)

                Dim result As Integer

                Await cnn.OpenAsync()


                'the calling cmd already has its sql and its params.... all we need to do is set the cnn
                cmd.Connection = cnn

                ' CInt turns Nothing (no rows) into 0, while a database NULL or a non-numeric
                ' value makes the conversion throw.
                result = CInt(Await cmd.ExecuteScalarAsync)

                Return result

            End Using

        End Function


    End Class


End Namespace
