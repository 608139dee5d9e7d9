' Builds a report with one item per station returned by the database, each paired with that
' station's enabler code record. The work method casts the attached database to the concrete
' MyriadDatabase and reads the station records. For each station it then reads the enabler code
' and adds an item to the results list. Items expose display text that is empty when the record
' behind it is missing. MyriadDatabase must be set before the report runs, or the work returns
' False.
Imports System.Threading
Imports GaldeLio.Common6
Imports GaldeLio.MyriadDatabaseCore6.Stations

Namespace Reports

    Public Class Station

        Public Class StationInformationReport
            Inherits ReportBase

            ''' <summary>
            ''' Nothing here assigns this field, so the report always says it does not use run
            ''' dates.
            ''' </summary>
            Private _UsesRunDates As Boolean = False
            Public MyriadDatabase As MyriadDatabaseBase
            Public Overrides ReadOnly Property UsesRunDates() As Boolean
                Get
                    Return _UsesRunDates
                End Get
            End Property

            ''' <summary>
            ''' Stays -1 because nothing here assigns it, so the report is not bound to a single
            ''' station.
            ''' </summary>
            Private _StationId As Integer = -1
            Public Overrides ReadOnly Property StationId As Integer
                Get
                    Return Me._StationId
                End Get
            End Property

            Public Class StationInformationReportItem
                Inherits ReportItem

                Public Property StationInfo As StationInfo
                Public Property StationEnablerCodeInfo As StationEnablerCodeInfo

                Public Sub New()

                End Sub

                ''' <summary>
                ''' Reads StationId before storing the record, so a Nothing argument fails here.
                ''' </summary>
                Public Sub New(stationInfo As StationInfo)
                    Me.Reference = stationInfo.StationId
                    Me.StationInfo = stationInfo
                End Sub

                Public ReadOnly Property EnabledCaption As String
                    Get
                        If Me.StationInfo Is Nothing Then
                            Return ""
                        Else
                            Return If(Me.StationInfo.IsEnabled, Localisation.My.Resources.GeneralResources.EnabledText, Localisation.My.Resources.GeneralResources.DisabledText)
                        End If
                    End Get
                End Property

                ''' <summary>
                ''' Joins whichever flags apply with ", ". A child training station gives the child
                ''' text and the training text, in that order. A station with neither flag gives an
                ''' empty string.
                ''' </summary>
                Public ReadOnly Property Information As String
                    Get
                        If Me.StationInfo Is Nothing Then
                            Return ""
                        Else
                            Dim value As New List(Of String)
                            With Me.StationInfo
                                If .ParentStationId.HasValue Then
                                    value.Add(My.Resources.DatabaseResources.ChildText)
                                End If
                                If .IsTrainingStation Then
                                    value.Add(My.Resources.DatabaseResources.TrainingText)
                                End If
                            End With
                            Return String.Join(", ", value).Trim
                        End If
                    End Get
                End Property

                ''' <summary>
                ''' The expired marker, when present, comes before the features line, separated by a
                ''' space. Trim removes the trailing space left when an expired record has an empty
                ''' features line.
                ''' </summary>
                Public ReadOnly Property FeaturesInformation As String
                    Get
                        If Me.StationEnablerCodeInfo Is Nothing Then
                            Return ""
                        Else
                            Dim value As New List(Of String)
                            With Me.StationEnablerCodeInfo
                                If .HasExpired Then
                                    value.Add(My.Resources.DatabaseResources.ExpiredWithBracketsText)
                                End If
                                value.Add(.AvailableFeaturesLine)
                            End With
                            Return String.Join(" ", value).Trim
                        End If
                    End Get
                End Property

            End Class

            Protected Overrides Async Function DoCreateReportWorkAsync(results As IList(Of ReportItem), progress As ProgressClass, props As Dictionary(Of String, String), metrics As Dictionary(Of String, Double), ct As CancellationToken) As Task(Of Boolean)
                If Me.MyriadDatabase Is Nothing Then
                    Return False
                End If
                ' CType throws if the attached instance is a different MyriadDatabaseBase
                ' subclass.
                Dim database As MyriadDatabase = CType(Me.MyriadDatabase, MyriadDatabase)
                Dim stations As List(Of StationInfo) = Await database.ReadStationInfosAsync(Nothing, Nothing, Me.SilentMode)
                ' Nothing means the read failed, so the report fails instead of producing an empty
                ' list.
                If stations Is Nothing Then Return False
                For Each info As StationInfo In stations
                    Dim value As New StationInformationReportItem(info)
                    ' Each enabler code read is awaited before the next station, so N stations
                    ' cost N+1 database reads.
                    value.StationEnablerCodeInfo = Await database.ReadStationEnablerCodeAsync(info.StationId, True, False, Me.SilentMode)
                    results.Add(value)
                Next
                Return True
            End Function

        End Class

    End Class

End Namespace
