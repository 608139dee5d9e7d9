' Wraps an mAirList SQLite database file so its data can be imported into a Myriad database, and
' checks attribute mappings before that import. The constructor keeps the file path and target
' database and builds the connection string once. ValidateMappingsAsync first clears every
' mapping's result, then runs the data type check, the optional value count check and the
' duplicate destination check in that order. Failures are always recorded on the mapping through
' IsValid and ValidationMessage. When silentMode is False, the first failure also throws, so later
' mappings stay unchecked.
Imports GaldeLio.MyriadMediaEngineCore6
Imports System.Data.SQLite

Namespace ThirdParty.mAirList
    Partial Public Class mAirListDatabase


#Region "Constructors"

        Public Sub New(databaseFile As String, myriadDatabase As MyriadDatabase)
            _DatabaseFile = databaseFile
            _MyriadDatabase = myriadDatabase
            ' BinaryGUID=False makes System.Data.SQLite read and write GUIDs as text rather than
            ' binary blobs.
            _ConnectionString = String.Format("Data Source={0}; BinaryGUID=False;", _DatabaseFile)
        End Sub

#End Region


#Region "Properties"

        ''' <summary>
        ''' collection of tracks retrieved from the database
        ''' </summary>
        ''' <remarks></remarks>
        Public ReadOnly Property Tracks As List(Of mAirListTrack)


        ''' <summary>
        ''' A collection of cue markers associated with a single track
        ''' </summary>
        ''' <remarks></remarks>
        Public ReadOnly Property CueMarkers As Dictionary(Of Integer, Dictionary(Of String, Single))

        Public ReadOnly Property Storages As List(Of mAirListStorage)

        ''' <summary>
        ''' gets the collection of station attributes we need to import into the myriad media database
        ''' </summary>
        ''' <returns></returns>
        Public ReadOnly Property ImportedAttributes As List(Of StationAttribute)


        ''' <summary>
        ''' The data attribute mapping information
        ''' </summary>
        Public Property Mappings As AttributeMappingCollection

        ''' <summary>
        ''' The connection string used to open the database
        ''' </summary>
        Public ReadOnly Property ConnectionString As String
            Get
                Return _ConnectionString
            End Get
        End Property
#End Region


#Region "Fields"

        Private _DatabaseFile As String

        Private _MyriadDatabase As MyriadDatabase

        Private _ConnectionString As String

        Private _StartMediaId As Integer

        Private _EndMediaId As Integer

        Private _ImportMode As ImportModeEnum

#End Region


#Region "Validations"

        Public Async Function ValidateMappingsAsync(mappings As AttributeMappingCollection, silentMode As Boolean, validateCounts As Boolean) As Task

            ' This reset is needed because the count and duplicate checks only look at mappings
            ' that are still valid. Stale results from an earlier run would otherwise hide
            ' mappings from them.
            For Each m In mappings.Mappings
                m.IsValid = True
                m.ValidationMessage = Nothing
            Next

            ' Order matters here. A mapping marked invalid by an earlier step is skipped by the
            ' count check, and in the duplicate check it cannot flag others.
            Await ValidateSourceDestinationDataTypesAsync(mappings, silentMode)

            If validateCounts = True Then
                Await ValidateCountsForCharacteristicsAsync(mappings, silentMode)
            End If

            Await ValidateDuplicateAssignmentsAsync(mappings, silentMode)
        End Function

        Public Async Function ValidateDuplicateAssignmentsAsync(mappings As AttributeMappingCollection, silentMode As Boolean) As Task

            Await Task.CompletedTask

            For Each m In mappings.Mappings

                If m.IsValid = True Then

                    ' Destinations match by type and by reference identity of Attribute, so equal
                    ' but distinct attribute objects do not count as duplicates. With A, B and C
                    ' all aimed at one attribute, visiting A flags B and C. B and C are then
                    ' skipped as invalid, so A stays valid and is named as the source.
                    Dim otherMappings = mappings.Mappings.Where(Function(s) s IsNot m AndAlso s.Destination.DestinationType = m.Destination.DestinationType AndAlso s.Destination.Attribute Is m.Destination.Attribute).ToList

                    For Each o In otherMappings
                        o.ValidationMessage = String.Format(My.Resources.DatabaseResources.Destination0IsAlreadySetToBeAssignedFromSource1Text, o.DestinationDisplayName, m.Source.Name)
                        o.IsValid = False
                        ' In non-silent mode this throws on the first duplicate, and the remaining
                        ' duplicates are left unflagged.
                        If silentMode = False Then Throw New Exception(o.ValidationMessage)

                    Next

                End If

            Next

        End Function

        Public Async Function ValidateCountsForCharacteristicsAsync(mappings As AttributeMappingCollection, silentMode As Boolean) As Task

            ' This is the most distinct values a destination media attribute may receive. The
            ' failure message reports it as the limit.
            Dim maxCount = 6

            For Each m In mappings.Mappings

                ' Only mappings that are still valid, target a media attribute and have a source
                ' Kind are count-checked.
                If m.IsValid = True AndAlso m.Destination.DestinationType = DestinationAttribute.DestinationTypeEnum.MediaAttribute Then

                    Dim maiAttribute = TryCast(m.Source.Tag, mAirListAttribute)

                    If maiAttribute IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(maiAttribute.Kind) Then

                        ' A missing destination media attribute is an error of its own. The
                        ' mapping skips the count logic, which would dereference it when building
                        ' its message.
                        If m.Destination.MediaAttribute Is Nothing Then
                            m.IsValid = False
                            Dim message = String.Format(My.Resources.DatabaseResources.TheDestinationMediaAttributeForSource0IsNotSetText, maiAttribute.Name)
                            m.ValidationMessage = message
                            If silentMode = False Then Throw New Exception(message)
                            Continue For
                        Else

                            Select Case m.Destination.MediaAttribute.AttributeType
                                Case AttributeTypeInfo.AttributesTypeEnum.StationStages _
                                     , AttributeTypeInfo.AttributesTypeEnum.Toggle _
                                     , AttributeTypeInfo.AttributesTypeEnum.FullText _
                                     , AttributeTypeInfo.AttributesTypeEnum.versionInfo

                                    'these attributes do not need to validate their counts.
                                    Continue For

                            End Select

                        End If

                        Dim validMaiRules = True
                        Dim sql As String = Nothing
                        Dim minCounCheck = 0

                        Select Case maiAttribute.Kind

                            ' With six or fewer declared values the mapping passes without a
                            ' query. With more, execution falls through with validMaiRules True,
                            ' and the query below replaces minCounCheck with the distinct value
                            ' count stored in the database.
                            Case mAirListAttribute.KindEnum.MultiCheck

                                'do not bother checking the sql: we know we will need at least the count 
                                minCounCheck = maiAttribute.Values.Count

                                If maiAttribute.Values.Count <= maxCount Then 'value is ok
                                    Continue For
                                End If

                            ' A Season source always fails; the message reports eight values
                            ' against the limit of six.
                            Case mAirListAttribute.KindEnum.Season

                                minCounCheck = 8
                                validMaiRules = False

                            ' Kinds not listed here keep validMaiRules True and minCounCheck 0, so
                            ' they also get the distinct value query.
                            Case mAirListAttribute.KindEnum.Special_Storage

                                validMaiRules = True

                        End Select

                        If validMaiRules = True Then

                            If maiAttribute.Kind = mAirListAttribute.KindEnum.Special_Storage Then

                                'real diff count are determined by how many storages we are going to be importing

                                sql = "SELECT COUNT([name]) FROM [storages]"
                                Dim cmd As New SQLiteCommand(sql)
                                minCounCheck = Await ExecuteScalarQuery(cmd)
                            Else
                                ' This counts distinct stored values for the attribute name. Rows
                                ' holding Rock, Pop and Rock give 2, which passes.
                                sql = "SELECT COUNT(DISTINCT [value]) FROM [item_attributes] WHERE [name] = @Name"
                                Dim cmd As New SQLiteCommand(sql)
                                cmd.Parameters.AddWithValue("@Name", maiAttribute.Name)
                                minCounCheck = Await ExecuteScalarQuery(cmd)
                            End If

                        End If

                        ' Seven distinct values exceed six and fail. A Season source fails even
                        ' though no count was queried.
                        If validMaiRules = False OrElse minCounCheck > maxCount Then
                            m.IsValid = False
                            Dim message = String.Format(My.Resources.DatabaseResources.SourceAttribute0Has1DifferentValuesInTheMAirListDatabaseButTheSelectedDestinationMyriadMediaAttribute2CanOnlySupportUpTo3DifferentValuesText,
                                                    maiAttribute.Name,
                                                    minCounCheck,
                                                    m.Destination.MediaAttribute.AttributeType.EnumName,
                                                    maxCount)

                            m.ValidationMessage = message
                            ' The message is stored before the throw, so it is kept whether or not
                            ' silentMode suppresses the exception.
                            If silentMode = False Then Throw New Exception(message)
                        End If

                    End If

                End If

            Next

        End Function

#End Region


    End Class

End Namespace
